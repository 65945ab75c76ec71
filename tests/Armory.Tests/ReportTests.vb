Imports System.Data.SqlClient
Imports System.IO
Imports Armory.ActionLogTableAdapters

''' <summary>
''' The reports as frmDXReports, frmActionLogRpt, frmRptInventories and the HTML report screens run them, against
''' the SQL Server stand-in (MainDatabase); each test works on its own database.
''' </summary>
<Collection("Armory My.Settings")>
Public Class ReportTests

    ''' <summary>
    ''' Four assets, two of each type: E001 and E004 are out ('O'), E002 and E003 are in, and only
    ''' E003 is out of service. The inspections mix MONTHLY rows with QUARTERLY and SEMIANNUAL ones,
    ''' so each inspection report can be checked for leaving out the other's types. The two action
    ''' log rows fall on consecutive days, and the two inventories differ in date and location, each
    ''' with one detail row.
    ''' </summary>
    Private Const SeedSql As String =
        "Insert Into Assets (AssetType, TagID, SerialNumber, Disposition, Shift, CurrentUser, CheckedOutFor, CheckedOutLocation, DateOut, OutOfService) Values ('RIFLE', 'E001', 'SN-1', 'O', '12', 'John Doe', 'DUTY', 'Gate 1', '2024-03-05 10:00:00', 0);" &
        "Insert Into Assets (AssetType, TagID, SerialNumber, Disposition, Shift, OutOfService) Values ('RADIO', 'E002', 'SN-2', 'I', '3', 0);" &
        "Insert Into Assets (AssetType, TagID, SerialNumber, Disposition, Shift, OutOfService) Values ('RIFLE', 'E003', 'SN-3', 'I', '14', 1);" &
        "Insert Into Assets (AssetType, TagID, SerialNumber, Disposition, Shift, CurrentUser, CheckedOutFor, CheckedOutLocation, DateOut, OutOfService) Values ('RADIO', 'E004', 'SN-4', 'O', '7', 'Jane Roe', 'OST (Offsite Training)', 'Range', '2024-03-06 11:00:00', 0);" &
        "Insert Into Users (UserID, FirstName, LastName) Values ('admin', 'Ad', 'Min');" &
        "Insert Into Employees (LastName, FirstName, TagID, EmployeeID, Shift) Values ('Doe', 'John', 'E006', '77', 'A');" &
        "Insert Into AssetInspectionLog (TagID, SerialNumber, InspectionType, InspectionDate, InspectedByID) Values ('E001', 'SN-1', 'MONTHLY', '2024-02-01', 1);" &
        "Insert Into AssetInspectionLog (TagID, SerialNumber, InspectionType, InspectionDate, InspectedByID) Values ('E002', 'SN-2', 'MONTHLY', '2024-03-02', 1);" &
        "Insert Into AssetInspectionLog (TagID, SerialNumber, InspectionType, InspectionDate, InspectedByID) Values ('E001', 'SN-1', 'MONTHLY', '2024-03-01', 1);" &
        "Insert Into AssetInspectionLog (TagID, SerialNumber, InspectionType, InspectionDate, InspectedByID) Values ('E001', 'SN-1', 'QUARTERLY', '2024-03-03', 1);" &
        "Insert Into AssetInspectionLog (TagID, SerialNumber, InspectionType, InspectionDate, InspectedByID) Values ('E002', 'SN-2', 'SEMIANNUAL', '2024-01-15', 1);" &
        "Insert Into ActionLog (TimeStamp, UserID, AssetID, Action) Values ('2024-03-14 10:30:00', 'admin', 'E001', 'Check Out');" &
        "Insert Into ActionLog (TimeStamp, UserID, AssetID, Action) Values ('2024-03-15 09:30:00', 'admin', 'E002', 'Check In');" &
        "Insert Into InventoryMaster (InventoryID, InventoryDate, InventoriedBy, Location) Values ('INV1', '2024-03-14 10:30:15', 'admin', 'Armory');" &
        "Insert Into InventoryMaster (InventoryID, InventoryDate, InventoriedBy, Location) Values ('INV2', '2024-03-16 08:00:00', 'admin', 'Gate 1');" &
        "Insert Into InventoryDetail (TagID, InventoryID) Values ('E001', 'INV1');" &
        "Insert Into InventoryDetail (TagID, InventoryID) Values ('E002', 'INV2');" &
        "Insert Into Locations (LocationName) Values ('Gate 1');" &
        "Insert Into Locations (LocationName) Values ('Range')"

    ''' <summary>Points My.Settings (both ways the program reads it) at a new database holding the seed rows.</summary>
    Private Shared Sub NewSeededDB()
        ' NewDB fills DBName through its ByRef parameter, so the separate name setting below
        ' matches the Initial Catalog in the connection string.
        Dim DBName As String = Nothing
        Dim CS As String = NewDB(DBName)
        ' The server, name, user and password fields and the whole connection string are all set,
        ' so code reading either form reaches the same new database.
        With Global.Armory.My.Settings
            .DBServerName = "127.0.0.1," & Server.Port
            .DBName = DBName
            .DBUserID = "sa"
            .DBPassWord = "x"
            .SQLConnectionString = CS
        End With
        ' The whole seed batch runs as a single ExecuteNonQuery, with its statements separated by
        ' semicolons.
        Using Conn As New SqlConnection(Global.Armory.My.Settings.SQLConnectionString), Cmd As New SqlCommand(SeedSql, Conn)
            Conn.Open()
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub ListReports_ShowAllAssets_CheckedInOrOutOnly_AndEmployees()
        NewSeededDB()
        ' Each report's adapter is pointed at the seeded database before CreateDocumentText fills
        ' and renders it.
        Dim All As New rptAssets
        All.AssetsAdapter1.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        Dim Text As String = All.CreateDocumentText()
        Assert.Contains("All Assets", Text)
        ' In the adapter's order, by type and serial number.
        Assert.Matches("SN-2[\s\S]*SN-4[\s\S]*SN-1[\s\S]*SN-3", Text)

        ' The checked-in report holds E002 and E003, whose disposition is 'I'. SN-3 appears
        ' although it is out of service, and SN-1, which is out, does not.
        Dim CheckedIn As New rptCheckedInAssets
        CheckedIn.AssetsAdapter1.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        Text = CheckedIn.CreateDocumentText()
        Assert.Contains("SN-2", Text)
        Assert.Contains("SN-3", Text)
        Assert.DoesNotContain("SN-1", Text)

        ' Only E001 and E004 are out. The pattern's dots don't cross line breaks, so SN-1's user,
        ' location and date out (2024-03-05) must sit on one line, followed by a single-page
        ' footer.
        Dim CheckedOut As New rptCheckedOutAssets
        CheckedOut.AssetsAdapterCO.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        Text = CheckedOut.CreateDocumentText()
        Assert.Matches("SN-1 .*John Doe .*Gate 1 .*3/5/2024", Text)
        Assert.DoesNotContain("SN-2", Text)
        Assert.Contains("Page 1 of 1", Text)

        ' The employee ID, last name and first name must appear in that order on one line.
        Dim Emps As New rptEmployees
        Emps.EmployeesAdapter1.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        Assert.Matches("77 .*Doe .*John", Emps.CreateDocumentText())
    End Sub

    <Fact>
    Public Sub InspectionLogs_GroupBySerialNumber_NewestFirst_EachWithItsTypes()
        NewSeededDB()
        Dim Monthly As New rptMthlyAssetInspectionLog
        ' This report takes its rows from an adapter built here and assigned to DataAdapter,
        ' pointed at the seeded database first.
        Dim ta As New taMthlyInspLog
        ta.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        Monthly.DataAdapter = ta
        Dim Text As String = Monthly.CreateDocumentText()
        ' These are the first positions of each value. Ascending order means SN-1's group lists
        ' 3/1 before 2/1 (newest first) and then comes SN-2 with 3/2. Because Order(0) must be
        ' found and the rest must sort after it, none of them can be -1.
        Dim Order As Integer() = {Text.IndexOf("SN-1"), Text.IndexOf("3/1/2024"), Text.IndexOf("2/1/2024"), Text.IndexOf("SN-2"), Text.IndexOf("3/2/2024")}
        Assert.True(Order(0) >= 0 AndAlso Order.SequenceEqual(Order.OrderBy(Function(i) i)), Text)
        ' The inspector's name comes from the seeded Users row (first and last name).
        Assert.Contains("Ad Min", Text)
        ' SN-1's QUARTERLY row of 3/3 is kept out of the monthly report.
        Assert.DoesNotContain("QUARTERLY", Text)

        Dim QtrSem As New rptQtrSemAssetInspectionLog
        Dim taSemi As New taSemiInspLog
        taSemi.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        QtrSem.DataAdapter = taSemi
        Text = QtrSem.CreateDocumentText()
        ' Each serial number ends its own line, and the dates and types of its rows follow it.
        ' This shows the grouping by serial number.
        Assert.Matches("SN-1[^\n]*\n[\s\S]*3/3/2024 +QUARTERLY[\s\S]*SN-2[^\n]*\n[\s\S]*1/15/2024 +SEMIANNUAL", Text)
        Assert.DoesNotContain("MONTHLY", Text)
    End Sub

    <Fact>
    Public Sub ActionLog_ByDateShowsThatDay_AllDatesShowsAll_DeleteByDateRemovesThatDay()
        NewSeededDB()
        Dim ByDate As New rptActionLog
        ' FillByDate loads the 3/14 through 3/15 range into the report's own dataset. Clearing
        ' DataAdapter leaves those rows as the ones rendered.
        ByDate.ActionLogAdapter2.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        ByDate.ActionLogAdapter2.FillByDate(ByDate.ActionLog1._ActionLog, #3/14/2024#, #3/15/2024#)
        ByDate.DataAdapter = Nothing
        Dim Text As String = ByDate.CreateDocumentText()
        ' The 3/14 10:30 row lies in the range. The 3/15 09:30 row lies past its upper bound.
        Assert.Contains("Check Out", Text)
        Assert.DoesNotContain("Check In", Text)

        ' This report keeps its adapter, so it renders every row, in time order.
        Dim AllDates As New rptActionLog
        AllDates.ActionLogAdapter2.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        Assert.Matches("Check Out[\s\S]*Check In", AllDates.CreateDocumentText())

        Dim alDT As New ActionLog.ActionLogDataTable
        Dim adapt As New ActionLogAdapter
        adapt.FillByDate(alDT, #3/14/2024#, #3/15/2024#)
        Assert.Equal(1, alDT.Count)
        ' Delete by date works on the main database that the screen counts and reports, though the program works on another.
        Global.Armory.Globals.SysMgr = New SystemManager With {.DBMgr = New DBManager(NewDB())}
        ' The form is shown so its load runs. Only the date part of the picker matters here: the
        ' row at 10:30 that day is deleted although the picker reads 8:00.
        Using frm As New frmActionLogRpt
            frm.Show()
            frm.dtpActionLog.Value = #3/14/2024 8:00:00 AM#
            ' Any message box the delete opens is answered OK, so the click returns.
            AnsweringDialogs(Sub() frm.btnDeleteRows.PerformClick())
        End Using
        ' FillByDate returns the row count: 3/14's row is gone and 3/15's stays.
        Assert.Equal(0, adapt.FillByDate(alDT, #3/14/2024#, #3/15/2024#))
        Assert.Equal(1, adapt.FillByDate(alDT, #3/15/2024#, #3/16/2024#))
    End Sub

    <Fact>
    Public Sub Inventories_AllOrTheOneTakenAtTheListedDate()
        NewSeededDB()
        Dim All As New rptInventory_With_Location
        All.PastInventoriesAdapter1.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        ' All past inventories are loaded into the report's dataset before it renders. INV1
        ' (Armory, E001 RIFLE SN-1) and INV2 (Gate 1, E002 RADIO SN-2) each show their location,
        ' type and serial on one line.
        All.PastInventoriesAdapter1.Fill(All.InventoryWithLocation1.PastInventories)
        Dim Text As String = All.CreateDocumentText()
        Assert.Matches("Armory .*RIFLE .*SN-1", Text)
        Assert.Matches("Gate 1 .*RADIO .*SN-2", Text)

        ' The inventory list shows each date as ToShortDateString + " " + ToLongTimeString.
        Dim Listed As Date = (From R As DataRow In New DBManager().Get_InventoryMaster_All.Rows Select CDate(R("InventoryDate"))).Min
        Dim One As New rptInventory_With_Location
        One.PastInventoriesAdapter1.Connection.ConnectionString = Global.Armory.My.Settings.SQLConnectionString
        ' Listed is INV1's 2024-03-14 10:30:15. Rebuilding it from the listed text keeps the
        ' seconds, so FillByInvDate matches INV1 only, and SN-2 from INV2 stays out.
        One.PastInventoriesAdapter1.FillByInvDate(One.InventoryWithLocation1.PastInventories, CDate(Listed.ToShortDateString + " " + Listed.ToLongTimeString))
        Text = One.CreateDocumentText()
        Assert.Contains("SN-1", Text)
        Assert.DoesNotContain("SN-2", Text)
    End Sub

    <Fact>
    Public Sub HtmlReports_WriteTheirFiles()
        NewSeededDB()
        ' Showing the form writes CurrentInventory.html to the temp folder, which is read back
        ' straight after.
        Using Summary As New frmInventorySummary
            Summary.Show()
            Dim Html As String = File.ReadAllText(Path.GetTempPath + "CurrentInventory.html")
            ' RIFLE: 2 in all, 1 checked in; 1 issued for duty, 1 in the armory, 1 out of service, 1 out.
            Assert.Contains("<b>RIFLE</b></td><td>2 / 1</td><td>1</td><td>1</td><td>0</td><td>1</td><td>0</td><td>1</td></tr>", Html)
            ' RADIO: 2 in all and 1 checked in (E002), with E004 out for OST; neither is out of
            ' service.
            Assert.Contains("<b>RADIO</b></td><td>2 / 1</td><td>0</td><td>1</td><td>1</td><td>0</td><td>0</td><td>1</td></tr>", Html)
        End Using

        Using ByType As New frmAssetReport
            ByType.Show()
            ' The asset report file lists SN-4, out for OST with Jane Roe, but not SN-1, which is
            ' out for DUTY.
            Dim Html As String = File.ReadAllText(Path.GetTempPath & "AssetReport.html")
            Assert.Contains("<b>SN-4</b></td><td>OST (Offsite Training)</td><td>Jane Roe", Html)
            Assert.DoesNotContain("SN-1", Html)
        End Using

        ' Connected mode and a new SystemManager are set before the location report is created,
        ' unlike for the two screens above.
        Global.Armory.Globals.WORKING_DISCONNECTED = False
        Global.Armory.Globals.SysMgr = New SystemManager
        Using ByLocation As New frmLocationReport
            ByLocation.Show()
            ' SN-1, out at Gate 1 for DUTY with John Doe, is listed; SN-4, out at Range, is not.
            Dim Html As String = File.ReadAllText(Path.GetTempPath & "LocationReport.html")
            Assert.Contains("<b>SN-1</b></td><td>DUTY</td><td>John Doe", Html)
            Assert.DoesNotContain("SN-4", Html)
        End Using
    End Sub

End Class
