' Builds an HTML table of the assets of the type chosen in a combo box and shows it in a browser
' control, which the Print button sends to the printer. On load the form deletes any leftover temp
' page, fills the combo with the distinct asset types from the Assets table and preselects RADIO,
' which raises SelectedIndexChanged and so builds the first report. CreateReport asks DBManager
' for the matching assets, appends one row per asset to the header from BeginningText, writes the
' page to a fixed temp file and navigates the browser to it. Changing the type, toggling the
' checkbox or pressing View rebuilds it.
Option Explicit On
Option Strict On

Imports System.IO
Imports NapexCommon

Public Class frmAssetReport
    Dim oDS As DataSet
    Dim DA As DataAccess
    Dim LVI As ListViewItem
    Dim DBM As DBManager
    ''' <summary>
    ''' One path shared by every build; each rebuild overwrites the same file.
    ''' </summary>
    Dim TempFile As String = Path.GetTempPath & "AssetReport.html"

    Private Sub frmInventorySummary_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            Dim ds As DataSet = Nothing
            Dim iCount As Integer
            If IO.File.Exists(TempFile) Then
                IO.File.Delete(TempFile)
            End If
            ' DBM must be set before the combo selection below, because selecting an item calls
            ' CreateReport, which exits early while DBM is Nothing.
            DBM = New DBManager
            da = New DataAccess(DataAccess.enumDBType.MSSQLServer, My.Settings.SQLConnectionString)

            ds = da.ExecuteQuery("Select distinct AssetType From Assets")
            For Each dr As DataRow In ds.Tables(0).Rows
                Me.cboAssetType.Items.Add(dr("AssetType").ToString)
            Next
            ' The loop does not stop at a match, so with several entries that trim and upper-case
            ' to RADIO the last one is selected; with none, nothing is selected and no report is
            ' built on load.
            For iCount = 0 To Me.cboAssetType.Items.Count - 1
                If Me.cboAssetType.Items(iCount).ToString.Trim.ToUpper = "RADIO" Then
                    Me.cboAssetType.SelectedIndex = iCount
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Public Sub CreateReport()
        Dim sData As String = ""
        Dim sw As StreamWriter = Nothing
        Dim ds As DataSet = Nothing
        Dim oLst As List(Of AssetRecord)
        Dim bShowAll As Boolean = False
        Try
            If DBM Is Nothing Then
                Exit Sub
            End If
            ' When the box was clear, setting it raises CheckedChanged, which runs CreateReport
            ' again, nested, before this call carries on.
            chkShowAll.Checked = True
            oLst = DBM.GetSpecificAssets(cboAssetType.Text)
            sData = BeginningText()
            For Each oAst In oLst
                If chkShowAll.Checked Then
                    bShowAll = True
                Else
                    bShowAll = False
                End If
                If bShowAll Then
                    ' Each asset becomes one row with shift, serial number, purpose, holder's full
                    ' name and checkout date, in the order of the five header columns.
                    sData = sData & "<tr align=" & Chr(34) & "center" & Chr(34) & "> <td> <b>" & oAst.Shift & "</b></td>"
                    sData = sData & "<td> <b>" & oAst.SerialNumber & "</b></td>"
                    sData = sData & "<td>" & oAst.CheckedOutFor & "</td>"
                    sData = sData & "<td>" & oAst.CurrentUser.FullName & "</td>"
                    sData = sData & "<td>" & oAst.DateCHeckedOut.ToString & "</td></tr>"
                Else
                    ' With the box clear, assets whose current user's first name starts with * get
                    ' no row.
                    If Not oAst.CurrentUser.FirstName.StartsWith("*") Then
                        sData = sData & "<tr align=" & Chr(34) & "center" & Chr(34) & "> <td> <b>" & oAst.Shift & "</b></td>"
                        sData = sData & "<td> <b>" & oAst.SerialNumber & "</b></td>"
                        sData = sData & "<td>" & oAst.CheckedOutFor & "</td>"
                        sData = sData & "<td>" & oAst.CurrentUser.FullName & "</td>"
                        sData = sData & "<td>" & oAst.DateCHeckedOut.ToString & "</td></tr>"

                    End If
                End If
            Next
            sData = sData & "</TABLE><p><BR><P><BR><p><BR><P><BR></center>"
            sData = sData & "</DIV></BODY></HTML>"

            ' The writer is closed before Navigate so the file is complete when the browser reads
            ' it.
            sw = New IO.StreamWriter(TempFile)
            sw.Write(sData)
            sw.Close()
            sw = Nothing
            WB.Navigate(TempFile)

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            da = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the page head, styles and table header row; CreateReport appends the rows and
    ''' closing tags, so the two must change together, and after an error this returns Nothing.
    ''' </summary>
    Private Function BeginningText() As String
        Try
            Dim sd As String = "<!DOCTYPE html PUBLIC -//W3C//DTD XHTML 1.1//EN http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd>" _
                               & "<html><head><title> " & cboAssetType.Text & " Checked Out </title><style type=" & Chr(34) _
                               & "text/css" & Chr(34) & ">" _
                               & "h1 {font-size:40px;} h1.sansserif{font-family:Arial,Helvetica,sans-serif;}" _
                               & "h2 {font-size:30px;} p {font-size:14px;} table.stat th, table.stat td {font-size : 77%;" _
                               & "font-family : " & Chr(34) & "Myriad Web" & Chr(34) & ",Verdana,Helvetica,Arial,sans-serif;" _
                               & "background : #efe none; color : #630; }</style></head><body>" _
                               & "<p><table border=" & Chr(34) & "1" & Chr(34) _
                               & " style=" & Chr(34) & "width:100%;font-family: Verdana; border-style: solid; border-color: Black" _
                               & Chr(34) & ">" _
                               & "<tr><b>   <th  align=" & Chr(34) & "center" & Chr(34) _
                               & ">       Weapon #</th>    <th align=" & Chr(34) & "center" & Chr(34) & ">        Serial Number</th>   <th align=" & Chr(34) & "center" & Chr(34) & ">       Checked Out For</th>    <th align=" & Chr(34) & "center" & Chr(34) & ">      Name</th>  <th align=" & Chr(34) & "center" & Chr(34) & ">      Date Checked Out</th></b></tr>"
            Return sd
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Private Sub btnView_Click(sender As Object, e As System.EventArgs) Handles btnView.Click
        Try
            Me.CreateReport()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As System.EventArgs) Handles btnPrint.Click
        ' Prints whatever page the browser currently shows, normally the last report built.
        WB.Print()
    End Sub

    Private Sub cboAssetType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboAssetType.SelectedIndexChanged
        CreateReport()
    End Sub

    Private Sub chkShowAll_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkShowAll.CheckedChanged
        CreateReport()
    End Sub
End Class
