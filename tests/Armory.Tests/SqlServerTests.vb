Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Serialization
Imports RenleTro.Data

''' <summary>
''' The main (SQL Server) database paths of the program, run through SqlClient against the SQL Server
''' stand-in (MainDatabase) on a free loopback port with the main schema script. Each test works on
''' its own database, which the server creates from the script at the first login.
''' </summary>
<Collection("Armory My.Settings")>
Public Class SqlServerTests

    Private Class SqlManager
        Inherits SqlConnectionManager
    End Class

    ''' <summary>frmStartUp's DBConnectionGood, which keeps no state of the form's.</summary>
    Private Shared Function DBConnectionGood(ByVal ConnString As String) As Boolean
        Dim Form As Object = FormatterServices.GetUninitializedObject(GetType(frmStartUp))
        Return GetType(frmStartUp).GetMethod("DBConnectionGood", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form, {ConnString})
    End Function

    <Fact>
    Public Sub DBConnectionGood_TrueOnTheServer_FalseOnAPortWithoutOne()
        Assert.True(DBConnectionGood(NewDB()))
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim FreePort As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Assert.False(DBConnectionGood(NewDB(Port:=FreePort)))
    End Sub

    <Fact>
    Public Sub DBManager_InsertReadUpdateAsset_AndRemoveActionLogKeepsOtherDays()
        Dim DBM As New DBManager(NewDB())
        Dim Asset As New AssetRecord With {.Type = "Rifle", .TagID = "E004010000003344", .SerialNumber = "AR-77",
            .DateCheckedIn = #3/5/2024 10:20:00 AM#, .InspectionDate1 = #2/1/2024 8:00:00 AM#, .InserviceDate = #1/15/2020 9:00:00 AM#,
            .InspectionDate2 = #2/2/2024 8:00:00 AM#, .InspectionDate3 = #2/3/2024 8:00:00 AM#, .Misc = "it's new"}
        Dim Reason As String = ""
        Assert.True(DBM.InsertAssRec(Asset, Reason))

        Dim Back As AssetRecord = DBM.GetAssetByTagID("E004010000003344")
        Assert.Equal(("Rifle", "AR-77", "I", "it's new", False), (Back.Type, Back.SerialNumber, Back.Disposition, Back.Misc, Back.OOS))
        Assert.Equal({#3/5/2024 10:20:00 AM#, #2/1/2024 8:00:00 AM#, #1/15/2020 9:00:00 AM#, #1/1/1900#},
                     {Back.DateCheckedIn, Back.InspectionDate1, Back.InserviceDate, Back.DateCHeckedOut})

        Back.Disposition = "O"
        Back.DateCHeckedOut = #4/6/2024 9:15:00 AM#
        Back.InspectionDate1 = #4/1/2024#
        Back.LastUser = New EmployeeRecord
        Back.CurrentUser = New EmployeeRecord
        Assert.True(DBM.UpdateAsset(Back))
        Dim Updated As AssetRecord = DBM.GetAssetByTagID("E004010000003344")
        Assert.Equal(("O", #4/6/2024 9:15:00 AM#, #4/1/2024#, #3/5/2024 10:20:00 AM#), (Updated.Disposition, Updated.DateCHeckedOut, Updated.InspectionDate1, Updated.DateCheckedIn))

        ' RemoveActionLog deletes one calendar day: today's rows go, yesterday's and tomorrow's stay.
        Assert.True(DBM.InsertActionLog("admin", "1", "Checked out"))
        For Each Stamp As Date In {Today.AddMinutes(-1), Today, Today.AddDays(1)}
            DBM.DA.ExecuteNonQuery("Insert Into ActionLog (TimeStamp, UserID, AssetID, Action) Values (@p0, 'admin', '1', 'dated')", Stamp)
        Next
        Assert.Equal(2, DBM.RemoveActionLog(Now))
        Assert.Equal(2, CInt(DBM.DA.ExecuteScalar("Select Count(*) From ActionLog")))
    End Sub

    <Fact>
    Public Sub FailingStatement_ReachesTheCallerAsSqlException()
        Dim DBM As New DBManager(NewDB())
        DBM.DA.ExecuteNonQuery("Drop Table AssetTypes")
        Dim Ex As Exception = Assert.Throws(Of Exception)(Sub() DBM.GetAllAssetTypes())
        Assert.IsType(Of SqlClient.SqlException)(Ex.InnerException)
        Assert.Contains("AssetTypes", Ex.InnerException.Message, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub SqlConnectionManager_NonQuerySingleItemAndCount()
        Dim Mgr As New SqlManager
        Mgr.OpenDatabase(NewDB())
        Try
            Assert.True(Mgr.IsOpen)
            Assert.Equal(1, Mgr.ExecuteNonQuery("Insert Into Locations (LocationName) Values ('Vault')"))
            Assert.Equal(1, Mgr.ExecuteNonQuery("Insert Into Locations (LocationName) Values ('Range')"))
            Assert.Equal(2, Mgr.ExecuteNonQuery("Update Locations Set RowTransferred = 1"))
            Assert.Equal("Range", Mgr.ExecuteSingleItemQuery("Select LocationName From Locations Order By LocationName"))
            Assert.Null(Mgr.ExecuteSingleItemQuery("Select LocationName From Locations Where LocationName = 'None'"))
            Assert.Null(SqlManager.GetStringValue(Mgr.ExecuteSingleItemQuery("Select LocationName From Locations Where LocationName = 'None'"), "none", True))
            Assert.Equal(2, Mgr.ExecuteCountQuery("Select Count(*) From Locations Where RowTransferred = 1"))
            ' A failing statement is logged and gives -1.
            Assert.Equal(-1, Mgr.ExecuteNonQuery("Insert Into NoSuchTable (X) Values (1)"))
        Finally
            Mgr.CloseDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub BackUpDatabase_WritesTheBackupFile()
        Dim DBName As String = Nothing
        Dim DBM As New DBManager(NewDB(DBName))
        Assert.True(DBM.InsertLocation("Vault"))
        Global.Armory.My.Settings.DBName = DBName
        Dim Target As String = Path.Combine(Path.GetTempPath(), DBName & ".bak")
        Assert.True(DBM.BackUpDatabase(Target))
        Assert.True(File.Exists(Target))
        Assert.True(New FileInfo(Target).Length > 0)
        File.Delete(Target)
    End Sub

    ''' <summary>Runs Work while the sign-in screen it opens is answered as Admin and its message boxes OK.</summary>
    Private Shared Sub SigningIn(ByVal Work As Action)
        InDialog(Of frmLogin)(Work, Function(Login) True,
                              Sub(Login)
                                  Login.txtUserID.Text = "Admin"
                                  Login.txtPassWord.Text = "12345678"
                                  Login.btnLogin.PerformClick()
                              End Sub)
    End Sub

    ''' <summary>
    ''' Work disconnected: the start screen's button, pressed once and again, makes the mobile file and
    ''' fills it from the main database; changes made on it are pending, and Sync Remote Data
    ''' (SyncMobileToMainDB) sends them back to the main database.
    ''' </summary>
    <Fact>
    Public Sub WorkDisconnected_CopiesTheMainDatabase_AndSyncSendsMobileChangesBack()
        Global.Armory.My.Settings.SQLConnectionString = NewDB()
        Global.Armory.My.Settings.SQLCEFileLocation = Path.Combine(Path.GetTempPath(), "ArmorySync" & Guid.NewGuid.ToString("N") & ".sdf")
        Global.Armory.My.Settings.ReaderType = "L400"
        Global.Armory.My.Settings.SettingsUpgraded = True
        Dim Main As New DBManager(Global.Armory.My.Settings.SQLConnectionString)
        Dim Reason As String = ""
        Assert.True(Main.InsertAssRec(New AssetRecord With {.Type = "Rifle", .TagID = "E004010000009911", .SerialNumber = "AR-9", .DateCheckedIn = #3/5/2024#,
            .InspectionDate1 = #2/1/2024#, .InspectionDate2 = #2/2/2024#, .InspectionDate3 = #2/3/2024#, .InserviceDate = #1/15/2020#}, Reason))
        Assert.True(Main.InsertLocation("Vault"))
        Main.DA.ExecuteNonQuery("Insert Into Qualifications (QualDescription) Values ('Rifle Range')")
        Main.DA.ExecuteNonQuery("Insert Into AssetQualXRef (AssetID, QualID) Select a._ID, q.QualID From Assets a, Qualifications q")

        Dim StartUp As New frmStartUp
        Try
            SigningIn(Sub() StartUp.Show())
            Assert.Equal("CONNECTED", StartUp.lblConnectionStatus.Text)
            SigningIn(Sub() StartUp.btnWorkDisconnected.PerformClick())
            SigningIn(Sub() StartUp.btnWorkDisconnected.PerformClick())
            Assert.Equal("WORKING DISCONNECTED", StartUp.lblConnectionStatus.Text)
            ' Setup accepted while the main database can't be reached signs in again on the mobile
            ' file, so the administrator's buttons (Sync HandHeld) find who is signed in.
            Dim MainDB As String = Global.Armory.My.Settings.SQLConnectionString
            SigningIn(Sub() InDialog(Of frmSetup)(AddressOf StartUp.btnSetup.PerformClick, Function(s) True,
                                                  Sub(s)
                                                      s.txtDBServerName.Text = "127.0.0.1,1"
                                                      s.btnOK.PerformClick()
                                                  End Sub))
            Assert.True(Globals.UserSec.CurrentUser.IsAdmin)
            Global.Armory.My.Settings.SQLConnectionString = MainDB
        Finally
            StartUp.Close()
            Global.Armory.WORKING_DISCONNECTED = False
        End Try
        Dim Mobile As New DBManager("Data Source=" & Global.Armory.My.Settings.SQLCEFileLocation & ";", True)
        Assert.Equal(1, CInt(Mobile.DA.ExecuteScalar("Select Count(*) From Assets")))
        Dim Asset As AssetRecord = Mobile.GetAssetByTagID("E004010000009911")
        Assert.Equal("AR-9", Asset.SerialNumber)
        Assert.Equal({"Vault"}, Mobile.GetAllLocations)
        Assert.False(Mobile.MobileRecordsToTransfer)

        Assert.True(Mobile.InsertLocation("Range"))
        Assert.True(Mobile.MobileRecordsToTransfer)
        Asset.Disposition = "O"
        Asset.LastUser = New EmployeeRecord
        Asset.CurrentUser = New EmployeeRecord
        Assert.True(Mobile.UpdateAsset(Asset))
        ' The sync reports its count in a message box.
        Dim Synced As Boolean
        AnsweringDialogs(Sub() Synced = Mobile.SyncMobileToMainDB)
        Assert.True(Synced)

        Assert.Equal({"Range", "Vault"}, Main.GetAllLocations.OrderBy(Function(x) x).ToArray)
        Assert.Equal("O", Main.GetAssetByTagID("E004010000009911").Disposition)
        Assert.False(Mobile.MobileRecordsToTransfer)

        ' Saving the asset's qualification again keeps one link.
        Assert.True(Mobile.SaveAssetQualifications(Asset.AssetID, New List(Of AssetQualification) From {New AssetQualification(Asset.AssetID, 1)}))
        Assert.Equal(1, CInt(Mobile.DA.ExecuteScalar("Select Count(*) From AssetQualXRef")))
        ' The asset deleted here is deleted in the main database by the sync offered at the next connected start, answered Yes, with no other message.
        Assert.True(Mobile.DeleteAssetByID(Asset.AssetID))
        Assert.Equal(2, AnsweringDialogs(Sub() Synced = Main.SyncMobileToMainDB, DialogResult.Yes))
        Assert.Null(Main.GetAssetByTagID("E004010000009911"))
        Assert.Equal(0, CInt(Mobile.DA.ExecuteScalar("Select Count(*) From DeletedMobily")))
    End Sub

End Class
