Imports System.IO
Imports NapexCommon
Imports RenleTro.Data

''' <summary>
''' The data layer as the program joins it: DBManager and UserSecurity on a mobile (SQL Server
''' Compact) database made by DBManager.CreateSQLCEDatabase at the path in My.Settings.
''' </summary>
<Collection("Armory My.Settings")>
Public Class DataTests

    ''' <summary>
    ''' RenleTro's SQL Server Compact manager, which is MustInherit.
    ''' </summary>
    Private Class CeManager
        Inherits SqlCeConnectionManager
    End Class

    ''' <summary>
    ''' Points My.Settings at a new mobile file and creates it as the program does.
    ''' </summary>
    Private Shared Function NewMobileDB() As DBManager
        Global.Armory.My.Settings.SQLCEFileLocation = Path.Combine(Path.GetTempPath(), "ArmoryData" & Guid.NewGuid.ToString("N") & ".sdf")
        Dim DBM As New DBManager(CeConnectionString, True)
        Assert.True(DBM.CreateSQLCEDatabase(True, False))
        Return DBM
    End Function

    Private Shared ReadOnly Property CeConnectionString As String
        Get
            Return "Data Source=" & Global.Armory.My.Settings.SQLCEFileLocation & ";"
        End Get
    End Property

    <Fact>
    Public Sub CreateSQLCEDatabase_MakesTheFileAndTables_ThatDataAccessAndRenleTroShare()
        Dim DBM As DBManager = NewMobileDB()
        Assert.True(File.Exists(Global.Armory.My.Settings.SQLCEFileLocation))
        Assert.True(DBM.InsertLocation("Armory Room"))
        Assert.True(DBM.AddToDeletedMobilyTable("Assets", "E0040100000012AB"))

        Dim Ce As New CeManager
        Ce.OpenDatabase(CeConnectionString)
        Try
            Assert.True(Ce.IsOpen)
            For Each Table As String In {"AssetQualXRef", "Assets", "AssetTypes", "EmployeeQualXRef", "Employees", "InventoryDetail", "InventoryMaster", "Qualifications", "TagAssociation", "UserAccessLog", "Users", "ActionLog"}
                Assert.Equal(0, Ce.ExecuteCountQuery("Select Count(*) From " & Table))
            Next
            Assert.Equal(1, Ce.ExecuteCountQuery("Select Count(*) From Locations Where LocationName = 'Armory Room' And RowTransferred = 0"))
            Assert.Equal(1, Ce.ExecuteCountQuery("Select Count(*) From DeletedMobily Where ItemTable = 'Assets'"))
        Finally
            Ce.CloseDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub InsertAssRec_ThenGetAssetByTagID_GivesTheAssetBack()
        Dim DBM As DBManager = NewMobileDB()
        Dim Asset As New AssetRecord With {.Type = "HandGun", .TagID = "E0040100000012AB", .SerialNumber = "GLK-1001",
            .DateCheckedIn = #3/5/2024 10:20:00 AM#, .InspectionDate1 = #2/1/2024#, .InspectionDate2 = #2/2/2024#,
            .InspectionDate3 = #2/3/2024#, .InserviceDate = #1/15/2020#, .Misc = "it's new", .OOS = True}
        Dim Reason As String = ""

        Assert.True(DBM.InsertAssRec(Asset, Reason))
        Dim Back As AssetRecord = DBM.GetAssetByTagID("E0040100000012AB")
        Assert.Equal(("HandGun", "GLK-1001", "I", "it's new", True), (Back.Type, Back.SerialNumber, Back.Disposition, Back.Misc, Back.OOS))
        Assert.Equal({#3/5/2024 10:20:00 AM#, #2/1/2024#, #2/2/2024#, #2/3/2024#, #1/15/2020#},
                     {Back.DateCheckedIn, Back.InspectionDate1, Back.InspectionDate2, Back.InspectionDate3, Back.InserviceDate})
        Assert.True(Back.AssetID > 0)
        Assert.Null(DBM.GetAssetByTagID("E0040100000099FF"))

        ' A second asset on the same tag is refused.
        Assert.False(DBM.InsertAssRec(Asset, Reason))
        Assert.Equal("Tag E0040100000012AB already exists", Reason)
    End Sub

    ''' <summary>
    ''' frmStartUp's first start: an empty Users table gets Admin/12345678, who can then sign in;
    ''' a wrong password or an unknown user gets nothing.
    ''' </summary>
    <Fact>
    Public Sub SignIn_DefaultAdminOnEmptyTable_RightAndWrongPassword()
        NewMobileDB()
        Dim UserSec As New UserSecurity(CeConnectionString, DataAccess.enumDBType.SQLCompact)
        Assert.Equal(0, UserSec.UserCount)
        If UserSec.UserCount = 0 Then
            Dim AdminUser As New User("Admin", "12345678")
            AdminUser.IsAdmin = True
            AdminUser.FirstName = "Admin"
            AdminUser.LastName = "Nimda"
            Assert.True(UserSec.SaveUser(AdminUser))
        End If
        Assert.Equal(1, UserSec.UserCount)
        Assert.False(UserSec.SaveUser(New User("Admin", "other")))

        Assert.Null(UserSec.LogIn("Admin", "1234567"))
        Assert.Null(UserSec.CurrentUser)
        Assert.NotEqual("", UserSec.Status)
        Assert.Null(UserSec.LogIn("Nobody", "12345678"))

        Dim U As User = UserSec.LogIn("Admin", "12345678")
        Assert.Same(U, UserSec.CurrentUser)
        Assert.True(U.LoggedIn)
        Assert.False(U.PassWordExpired)
        Assert.True(U.IsAdmin)
        Assert.Equal("Nimda", U.LastName)
    End Sub

    ''' <summary>
    ''' An expired password still names the user (frmStartUp reads CurrentUser) but does not log in;
    ''' the new password entered in frmPWEntry then does.
    ''' </summary>
    <Fact>
    Public Sub SignIn_ExpiredPassword_MustBeChangedBeforeLoggingIn()
        NewMobileDB()
        Dim UserSec As New UserSecurity(CeConnectionString, DataAccess.enumDBType.SQLCompact)
        Assert.True(UserSec.SaveUser(New User("jdoe", "old-pw")))
        Dim DA As New DataAccess(2, CeConnectionString)
        DA.ExecuteNonQuery("Update Users Set PasswordExpires = @p0 Where UserID = 'jdoe'", Now.AddDays(-1))

        Dim U As User = UserSec.LogIn("jdoe", "old-pw")
        Assert.Same(U, UserSec.CurrentUser)
        Assert.True(U.PassWordExpired)
        Assert.False(U.LoggedIn)

        U.Password = "new-pw"
        Assert.True(UserSec.UpdateUser(U))
        Assert.Null(UserSec.LogIn("jdoe", "old-pw"))
        Assert.True(UserSec.LogIn("jdoe", "new-pw").LoggedIn)
    End Sub

    ''' <summary>
    ''' frmLogin locks the account that failed three times on the next try; the right password no
    ''' longer signs in.
    ''' </summary>
    <Fact>
    Public Sub SignIn_LockAfterThreeFailures_RefusesTheRightPassword()
        NewMobileDB()
        Dim UserSec As New UserSecurity(CeConnectionString, DataAccess.enumDBType.SQLCompact)
        Assert.True(UserSec.SaveUser(New User("jdoe", "secret")))
        For Attempt As Integer = 1 To 3
            Assert.Null(UserSec.LogIn("jdoe", "guess" & Attempt))
        Next
        Assert.True(UserSec.LockAccount("jdoe"))

        Assert.Null(UserSec.LogIn("jdoe", "secret"))
        Assert.Null(UserSec.CurrentUser)
        Assert.Contains("locked", UserSec.Status)
    End Sub

    ''' <summary>
    ''' The sign-in screen counts failures for the name that failed: after three as one user, the next
    ''' try locks that account, not another name typed in the box then.
    ''' </summary>
    <Fact>
    Public Sub SignInScreen_LocksTheAccountThatFailed_NotTheNameTypedAfter()
        NewMobileDB()
        Dim UserSec As New UserSecurity(CeConnectionString, DataAccess.enumDBType.SQLCompact)
        Assert.True(UserSec.SaveUser(New User("jdoe", "secret")))
        Assert.True(UserSec.SaveUser(New User("asmith", "other")))
        Using Login As New frmLogin(UserSec)
            Login.Show()
            Login.txtUserID.Text = "jdoe"
            For Attempt As Integer = 1 To 3
                Login.txtPassWord.Text = "guess" & Attempt
                Assert.Equal(1, AnsweringDialogs(AddressOf Login.btnLogin.PerformClick))
            Next
            Login.txtUserID.Text = "asmith"
            Assert.Equal(1, AnsweringDialogs(AddressOf Login.btnLogin.PerformClick))
        End Using
        Assert.Null(UserSec.LogIn("jdoe", "secret"))
        Assert.True(UserSec.LogIn("asmith", "other").LoggedIn)
    End Sub

    ''' <summary>
    ''' Working disconnected, an employee and the qualifications it holds come from the mobile file.
    ''' </summary>
    <Fact>
    Public Sub WorkingDisconnected_GetEmployeeByTagID_ReadsQualificationsFromTheMobileFile()
        Dim DBM As DBManager = NewMobileDB()
        Global.Armory.WORKING_DISCONNECTED = True
        Try
            Assert.True(DBM.InsertEmployee(New EmployeeRecord With {.FirstName = "Jane", .LastName = "Doe", .TagID = "E0040100000034CD", .EmployeeId = "1001", .Shift = "Day"}))
            Assert.True(DBM.SaveQualificationDefinition(New QualificationDefinition With {.Description = "Handgun"}))
            Assert.True(DBM.SaveEmployeeQualification(DBM.GetLastEmployeeIDAdded, 1, #1/2/2024#, #1/2/2099#, "GLK-1001"))

            Dim Emp As EmployeeRecord = DBM.GetEmployeeByTagID("E0040100000034CD")
            Assert.Equal("Jane Doe - Day", Emp.FullName)
            Assert.Equal(("Handgun", #1/2/2099#), (Assert.Single(Emp.Qualifications).QualDescription, Emp.Qualifications(0).ExpirationDate))
        Finally
            Global.Armory.WORKING_DISCONNECTED = False
        End Try
    End Sub

End Class
