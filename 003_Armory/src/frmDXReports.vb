Imports Armory.ActionLogTableAdapters


Public Class frmDXReports

    ''' <summary>
    ''' Handles the All Assets button despite its name; the Qrtrly-Semi Inspection button (Button1)
    ''' is handled by Button1_Click_1.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllAssets.Click
        ' Any failure, such as an unreachable database, is shown in a message box and this menu
        ' stays open.
        Try
            Dim frmAllAssets As rptAssets
            frmAllAssets = New Armory.rptAssets
            ' The connection string must be set before the preview, because building the preview
            ' document is when the adapter queries the database.
            frmAllAssets.AssetsAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString
            frmAllAssets.ShowPreviewDialog()
            frmAllAssets.AssetsAdapter1.Dispose()
            frmAllAssets.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnInventories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInventories.Click
        Try
            ' Using disposes the inventory window once its modal dialog closes; it opens at this
            ' menu's top-left corner.
            Using frmAssetInventory As frmRptInventories = New frmRptInventories
                frmAssetInventory.Left = Me.Left
                frmAssetInventory.Top = Me.Top
                frmAssetInventory.ShowDialog()
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnAllEmployees_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllEmployees.Click
        Try
            Dim frmAllEmployees As rptEmployees
            frmAllEmployees = New Armory.rptEmployees
            ' Set before the preview for the same reason as in the All Assets handler.
            frmAllEmployees.EmployeesAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString
            frmAllEmployees.ShowPreviewDialog()
            frmAllEmployees.EmployeesAdapter1.Dispose()
            frmAllEmployees.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCheckedInAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckedInAssets.Click
        Try
            Dim frmCheckedInAssets As rptCheckedInAssets
            frmCheckedInAssets = New Armory.rptCheckedInAssets
            frmCheckedInAssets.AssetsAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString
            frmCheckedInAssets.ShowPreviewDialog()
            frmCheckedInAssets.AssetsAdapter1.Dispose()
            frmCheckedInAssets.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCheckedOutAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckedOutAssets.Click
        Try
            Dim frmCheckedOutAssets As rptCheckedOutAssets
            frmCheckedOutAssets = New Armory.rptCheckedOutAssets
            frmCheckedOutAssets.AssetsAdapterCO.Connection.ConnectionString = My.Settings.SQLConnectionString
            frmCheckedOutAssets.ShowPreviewDialog()
            frmCheckedOutAssets.AssetsAdapterCO.Dispose()
            frmCheckedOutAssets.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnMonthlyInspection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonthlyInspection.Click
        Try
            Dim rptInspLog As rptMthlyAssetInspectionLog

            rptInspLog = New rptMthlyAssetInspectionLog
            ' The adapter handed to the report must already point at the configured database
            ' before the preview queries it.
            Dim ta As New taMthlyInspLog
            ta.Connection.ConnectionString = My.Settings.SQLConnectionString
            rptInspLog.DataAdapter = ta
            rptInspLog.ShowPreviewDialog()
            ta.Dispose()
            rptInspLog.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the quarterly/semi-annual inspection log preview, following the same steps as the
    ''' monthly one.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim rptInspLog As rptQtrSemAssetInspectionLog

            rptInspLog = New rptQtrSemAssetInspectionLog
            Dim ta As New taSemiInspLog
            ta.Connection.ConnectionString = My.Settings.SQLConnectionString
            rptInspLog.DataAdapter = ta

            rptInspLog.ShowPreviewDialog()
            ta.Dispose()
            rptInspLog.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnActionLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActionLog.Click
        Try
            Using frmAL As New frmActionLogRpt
                frmAL.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnAllAssets_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAllAssets.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            cmsRightClick.Show()
        End If
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click

    End Sub
End Class
