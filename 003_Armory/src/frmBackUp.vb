' Lets the user pick a folder and writes a database backup file named Armory.BAK into it,
' remembering the folder in application settings. Form load and the browse button both prefill
' from that saved folder. The backup button checks the folder, saves it, moves any earlier backup
' aside to a "Bak_" copy, then has SysMgr.DBMgr write the new file and reports the result in the
' status label.
Imports System.IO
Imports NapexCommon
Public Class frmBackUp

    Dim DBFileName As String = "Armory.BAK"

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' The dialog starts at the saved folder only if that folder still exists.
        If Not My.Settings.BackUpLocation = "" Then
            If (Directory.Exists(My.Settings.BackUpLocation)) Then
                fbd.SelectedPath = My.Settings.BackUpLocation
            End If
        End If
        fbd.ShowDialog()
        ' The text box changes only when the selected path exists on disk.
        If Directory.Exists(fbd.SelectedPath) Then
            txtBackUpDir.Text = fbd.SelectedPath
        End If
    End Sub

    Private Sub frmBackUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not My.Settings.BackUpLocation = "" Then
            txtBackUpDir.Text = My.Settings.BackUpLocation
        End If
    End Sub

    Private Sub btnBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp.Click

        Dim BackUpTo As String = ""


        Try
            If Directory.Exists(txtBackUpDir.Text) = False Then
                MsgBox("This directory does not exist.  Please select another location")
                Exit Sub
            End If
            BackUpTo = txtBackUpDir.Text
            ' The trailing backslash lets file names be joined by plain concatenation, e.g.
            ' "D:\Backups" becomes "D:\Backups\", giving "D:\Backups\Armory.BAK".
            If BackUpTo.EndsWith("\") = False Then BackUpTo = txtBackUpDir.Text & "\"
            My.Settings.BackUpLocation = BackUpTo
            My.Settings.Save()

            Try
                lblStatus.Text = "Beginning Database BackUp"

                ' Copying the old backup to Bak_Armory.BAK and deleting it means the existence
                ' check after the backup sees only the newly written file.
                If File.Exists(BackUpTo & DBFileName) Then
                    File.Copy(BackUpTo & DBFileName, BackUpTo & "Bak_" & Path.GetFileName(DBFileName), True)
                    File.Delete(BackUpTo & DBFileName)
                End If
                SysMgr.DBMgr.BackUpDatabase(BackUpTo & DBFileName)
                If File.Exists(BackUpTo & DBFileName) Then
                    ' Success means the file exists and was written today. If the file is missing,
                    ' the status stays at "Beginning Database BackUp".
                    If File.GetLastWriteTime(BackUpTo & DBFileName).Date.ToShortDateString = Now.ToShortDateString Then
                        lblStatus.Text = "Database Backup Successful"
                        ' Lets the label repaint, so the success text can show before it is
                        ' replaced.
                        Application.DoEvents()
                        lblStatus.Text = "Finished with system Backup"

                    Else
                        lblStatus.Text = "Soemthing went wrong backing up the database"
                    End If
                End If


            Catch ex As Exception
                MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
            End Try
        Catch ex As Exception
            ' Catches failures in the folder check and settings save; the inner handler covers the
            ' backup steps.
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

  
    Private Sub btnBackUp_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp.Click

    End Sub
End Class
