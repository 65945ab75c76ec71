' Lets the user pick and preview reports. Most buttons build a report, point its table adapter at
' the database in My.Settings.SQLConnectionString, show a modal preview, then dispose the adapter
' and the report once the preview closes. Two buttons open other report forms as modal dialogs.
' Each click handler catches any exception and shows only its message, so an error never escapes
' to the caller.
Imports Armory.ActionLogTableAdapters


Public Class frmDXReports

    Private Sub btnAllAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllAssets.Click
        Try
            Dim rptAllAssets As rptAssets
            rptAllAssets = New Armory.rptAssets
            ' The connection string is set before the preview so that any data the report loads
            ' during preview comes from the configured database.
            rptAllAssets.AssetsAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString
            ' ShowPreviewDialog is modal, so the Dispose calls below run only after the user
            ' closes the preview window.
            rptAllAssets.ShowPreviewDialog()
            rptAllAssets.AssetsAdapter1.Dispose()
            rptAllAssets.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnInventories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInventories.Click
        Try
            ' The Using block disposes the inventory form after ShowDialog returns, even if an
            ' exception is thrown.
            Using frmAssetInventory As frmRptInventories = New frmRptInventories
                ' Copying Left and Top opens the dialog at this form's top-left corner; this only
                ' takes effect if the dialog's StartPosition allows manual placement.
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
            Dim rptAllEmployees As rptEmployees
            rptAllEmployees = New Armory.rptEmployees
            rptAllEmployees.EmployeesAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString
            rptAllEmployees.ShowPreviewDialog()
            rptAllEmployees.EmployeesAdapter1.Dispose()
            rptAllEmployees.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCheckedInAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckedInAssets.Click
        Try
            Dim rptCheckedIn As rptCheckedInAssets
            rptCheckedIn = New Armory.rptCheckedInAssets
            rptCheckedIn.AssetsAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString
            rptCheckedIn.ShowPreviewDialog()
            rptCheckedIn.AssetsAdapter1.Dispose()
            rptCheckedIn.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCheckedOutAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckedOutAssets.Click
        Try
            Dim rptCheckedOut As rptCheckedOutAssets
            rptCheckedOut = New Armory.rptCheckedOutAssets
            ' This report's adapter field is AssetsAdapterCO rather than AssetsAdapter1, so the
            ' checked-out report is wired separately from the other asset reports.
            rptCheckedOut.AssetsAdapterCO.Connection.ConnectionString = My.Settings.SQLConnectionString
            rptCheckedOut.ShowPreviewDialog()
            rptCheckedOut.AssetsAdapterCO.Dispose()
            rptCheckedOut.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnMonthlyInspection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonthlyInspection.Click
        Try
            Dim rptInspLog As rptMthlyAssetInspectionLog

            rptInspLog = New rptMthlyAssetInspectionLog
            ' Here the adapter is created by this form and assigned to the report's DataAdapter,
            ' so this handler owns it and disposes it after the preview.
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
    ''' Builds the rptQtrSemAssetInspectionLog report with a taSemiInspLog adapter, following the
    ''' same steps as the monthly inspection report.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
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
            ' Unlike the inventories dialog, this form is shown at its own default position.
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
        ' Only a right-button release shows the context menu; left clicks are handled by
        ' btnAllAssets_Click.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            cmsRightClick.Show()
        End If
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click

    End Sub
End Class
