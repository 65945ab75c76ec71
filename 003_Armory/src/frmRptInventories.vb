' Lets the user pick one past inventory, or all of them, and preview the inventory-with-location
' report for that choice. On load, the combo box is filled from the inventory master table with
' one entry per dated inventory. On Create Report, the selected text decides whether the report's
' adapter loads every past inventory or only the ones matching the parsed date. Errors in either
' handler are logged, not shown to the user.
Imports RenleTro.Logger

Public Class frmRptInventories
    Private DBMgr As New DBManager
    Private tblInventoriesMaster As DataTable = Nothing

    Private Sub frmRptActivityByEmployee_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.cboInventories.Items.Clear()
            ' This entry must stay first, because index 0 is selected by default and the report
            ' click matches this exact text.
            Me.cboInventories.Items.Add("All Inventories")

            tblInventoriesMaster = DBMgr.Get_InventoryMaster_All

            If tblInventoriesMaster IsNot Nothing AndAlso tblInventoriesMaster.Rows.Count > 0 Then

                Dim adr As DataRow
                Dim invdatetime_string As String
                Dim invdate_datetime As DateTime
                For Each adr In tblInventoriesMaster.Rows
                    ' Rows with a null InventoryDate are skipped and never appear in the list.
                    If IsDBNull(adr.Item("InventoryDate")) = False Then
                        invdate_datetime = CDate(adr.Item("InventoryDate"))
                        ' The text is the short date and the long time joined by a space. The
                        ' report click converts this same text back with CDate, so both formats
                        ' must stay readable by it.
                        invdatetime_string = CStr(invdate_datetime.ToShortDateString + " " + invdate_datetime.ToLongTimeString)
                        cboInventories.Items.Add(invdatetime_string)
                    End If
                Next
            End If


            cboInventories.SelectedIndex = 0

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error in frmRptActivityByEmployee_Load:  " & ex.Message)
        End Try
    End Sub

    Private Sub btnCreateReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateReport.Click
        Try


            Dim rpt As New Armory.rptInventory_With_Location
            ' The connection string is set before any Fill so the adapter queries the configured
            ' database.
            rpt.PastInventoriesAdapter1.Connection.ConnectionString = My.Settings.SQLConnectionString

            If Me.cboInventories.Text = "All Inventories" Then
                rpt.PastInventoriesAdapter1.Fill(rpt.InventoryWithLocation1.PastInventories)
            Else
                Dim dtCurrentInvDate As DateTime = CDate(Me.cboInventories.Text)
                rpt.PastInventoriesAdapter1.FillByInvDate(rpt.InventoryWithLocation1.PastInventories, dtCurrentInvDate)
            End If

            rpt.ShowPreviewDialog()

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error in btnCreateReport_Click:  " & ex.Message)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
