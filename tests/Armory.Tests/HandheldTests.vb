Imports System.IO
Imports System.Reflection

''' <summary>
''' Handheld sync through frmStartUp's own steps, on the main database (the SQL Server stand-in) and
''' a device folder (ARMORY_HANDHELD) that the RAPI stand-in maps device paths into.
''' </summary>
<Collection("Armory My.Settings")>
Public Class HandheldTests

    Private ReadOnly Device As String = Path.Combine(Path.GetTempPath(), "ArmoryDevice" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Field initializers run before the constructor's body, so this form is built before the
    ''' settings and Globals below are assigned.
    ''' </summary>
    Private ReadOnly StartUp As New frmStartUp

    ''' <summary>A new main database holding one asset, an employee with a qualification and a location; Admin signed in.</summary>
    Public Sub New()
        Global.Armory.My.Settings.SQLConnectionString = NewDB()
        Globals.WORKING_DISCONNECTED = False
        ' A separate desktop folder for each test. The pull test counts the files in its BackUp
        ' subfolder.
        Globals.DeskTopDirectory = Path.Combine(Path.GetTempPath(), "ArmoryDesk" & Guid.NewGuid.ToString("N")) & "/"
        Globals.SysMgr = New SystemManager
        Dim Reason As String = ""
        Assert.True(SysMgr.DBMgr.InsertAssRec(New AssetRecord With {.Type = "Rifle", .TagID = "E004010000005566", .SerialNumber = "R-1", .DateCheckedIn = #1/1/2024#,
            .InspectionDate1 = #1/2/2024#, .InspectionDate2 = #1/3/2024#, .InspectionDate3 = #1/4/2024#, .InserviceDate = #1/5/2020#}, Reason))
        Assert.True(SysMgr.DBMgr.InsertEmployee(New EmployeeRecord With {.FirstName = "Ann", .LastName = "Lee", .TagID = "E004010000007788"}))
        SysMgr.DBMgr.DA.ExecuteNonQuery("Insert Into Qualifications (QualDescription) Values ('Rifle Range')")
        ' One employee times one qualification gives a single row, expiring 12/31/2030.
        SysMgr.DBMgr.DA.ExecuteNonQuery("Insert Into EmployeeQualXRef (EmployeeID, QualID, ExpirationDate, DateQualified) Select e._ID, q.QualID, '12/31/2030', '1/1/2024' From Employees e, Qualifications q")
        Assert.True(SysMgr.DBMgr.InsertLocation("Vault"))
        ' Set before any step runs, so device paths resolve into this folder.
        Environment.SetEnvironmentVariable("ARMORY_HANDHELD", Device)
        Directory.CreateDirectory(Device)
    End Sub

    Private Sub Run(ByVal StepName As String)
        ' Calls a private, parameterless step by name. A wrong name makes GetMethod return
        ' Nothing, and an exception inside the step arrives wrapped in a
        ' TargetInvocationException.
        GetType(frmStartUp).GetMethod(StepName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(StartUp, Nothing)
    End Sub

    ''' <summary>The device folder that stands for My.Settings.HandHeldPath.</summary>
    Private Function DeviceFile(ByVal Name As String) As String
        ' Backslashes become forward slashes and the outer slashes are trimmed, so Path.Combine
        ' does not treat the path as rooted and drop Device. For example, "\A\B\" becomes "A/B".
        Return Path.Combine(Device, HandHeldDirectory.Replace("\"c, "/"c).Trim("/"c), Name)
    End Function

    <Fact>
    Public Sub Push_WritesAssetEmployeeAndLocationListsToTheDevice()
        Run("SynchHandheld_New")
        Assert.Contains("<TagID>E004010000005566</TagID>", File.ReadAllText(DeviceFile("AllAssets.XML")))
        Dim Employees As String = File.ReadAllText(DeviceFile("AllEmployees.XML"))
        Assert.Contains("<FullName>", Employees)
        Assert.Contains("<Description>Rifle Range</Description>", Employees)
        ' One location per line, ending in CRLF, and only "Vault".
        Assert.Equal("Vault" & vbCrLf, File.ReadAllText(DeviceFile("AllLocations.txt")))
    End Sub

    <Fact>
    Public Sub Pull_AppliesAssetUpdatesAndImportsInventories_ThenClearsTheDevice()
        ' The rifle is out of service, held by employee 7 and last by Bob, with no current user's name; only the date sent may change.
        SysMgr.DBMgr.DA.ExecuteNonQuery("Update Assets Set OutOfService = 1, CurrentUserID = 7, CurrentUser = '', LastUser = 'Bob Brown - Day'")
        Dim Asset As AssetRecord = SysMgr.DBMgr.GetAssetByTagID("E004010000005566")
        ' Pushing first creates the handheld folder under Device that the files below are written
        ' into.
        Run("SynchHandheld_New")
        ' The date is written in the current culture's short date format.
        File.WriteAllText(DeviceFile("AssetUpdates.XML"), "<Updates><Update><AssetID>" & Asset.AssetID & "</AssetID><MonthlyInspection>" &
                          #6/7/2024#.ToShortDateString & "</MonthlyInspection></Update></Updates>")
        File.WriteAllText(DeviceFile("INV_1234_a.xml"), "<?xml version=""1.0""?><Inventory><Asset><TagID>E004010000005566</TagID></Asset></Inventory>")
        ' LoadAssetUpdates reports its count in a message box.
        AnsweringDialogs(Sub() Run("UpdateFromHandheld"))

        Dim Updated As AssetRecord = SysMgr.DBMgr.GetAssetByTagID("E004010000005566")
        ' Only InspectionDate1 takes the sent date. InspectionDate2, the out-of-service flag and
        ' CurrentUserID keep their stored values.
        Assert.Equal((#6/7/2024#, #1/3/2024#, True, 7), (Updated.InspectionDate1, Updated.InspectionDate2, Updated.OOS, Updated.CurrentUserID))
        Dim Users As DataRow = SysMgr.DBMgr.DA.ExecuteQuery("Select CurrentUser, LastUser From Assets").Tables(0).Rows(0)
        Assert.Equal(("", "Bob Brown - Day"), (Users("CurrentUser").ToString, Users("LastUser").ToString))
        Dim Master As DataTable = SysMgr.DBMgr.DA.ExecuteQuery("Select InventoryID, InventoriedBy From InventoryMaster").Tables(0)
        ' The "1234" in the file name INV_1234_a.xml becomes InventoriedBy, on exactly one master
        ' row.
        Assert.Equal("1234", Master.Rows.Cast(Of DataRow).Single()("InventoriedBy"))
        Assert.Equal(1, CInt(SysMgr.DBMgr.DA.ExecuteScalar("Select Count(*) From InventoryDetail Where TagID = 'E004010000005566' And InventoryID = '" & Master.Rows(0)("InventoryID") & "'")))
        Assert.False(File.Exists(DeviceFile("AssetUpdates.XML")) OrElse File.Exists(DeviceFile("INV_1234_a.xml")))
        ' The BackUp folder must hold exactly two files.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(DeskTopDirectory, "BackUp")).Length)
    End Sub
End Class
