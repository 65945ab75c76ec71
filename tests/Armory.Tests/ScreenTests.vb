Imports System.IO
Imports NapexCommon

''' <summary>
''' The new screens' save paths, driven through their own buttons while working disconnected on a
''' mobile (SQL Server Compact) database that DBManager.CreateSQLCEDatabase makes.
''' </summary>
<Collection("Armory My.Settings")>
Public Class ScreenTests

    ''' <summary>
    ''' A new mobile database at My.Settings.SQLCEFileLocation, worked on disconnected, with Admin
    ''' signed in as frmStartUp signs in.
    ''' </summary>
    Private Shared Function SignInOnNewMobileDB() As DBManager
        ' Each sign-in gets a new .sdf path, so no two tests share a mobile file. The connection
        ' string below is built from this setting.
        Global.Armory.My.Settings.SQLCEFileLocation = Path.Combine(Path.GetTempPath(), "ArmoryScreens" & Guid.NewGuid.ToString("N") & ".sdf")
        Dim CS As String = "Data Source=" & Global.Armory.My.Settings.SQLCEFileLocation & ";"
        Dim DBM As New DBManager(CS, True)
        ' The database file must be created before the user store below opens the same file.
        Assert.True(DBM.CreateSQLCEDatabase(True, False))
        Globals.WORKING_DISCONNECTED = True
        ' Users are saved to the same Compact file and checked against it, so the sign-in reaches
        ' the mobile database.
        Globals.UserSec = New UserSecurity(CS, DataAccess.enumDBType.SQLCompact)
        Dim Admin As New User("Admin", "12345678")
        Admin.IsAdmin = True
        Globals.UserSec.SaveUser(Admin)
        ' LogIn must report LoggedIn, so the screens find an administrator signed in.
        Assert.True(Globals.UserSec.LogIn("Admin", "12345678").LoggedIn)
        Return DBM
    End Function

    <Fact>
    Public Sub Setup_FirstRunEditsOnlySettings_AdminAddsUserAssetTypeQualificationLocation()
        ' With no user store there is no signed-in user, and the first-run setup keeps the
        ' administrator group disabled.
        Globals.UserSec = Nothing
        Using FirstRun As New frmSetup
            FirstRun.Show()
            Assert.False(FirstRun.gbAdmin.Enabled)
        End Using

        Dim DBM As DBManager = SignInOnNewMobileDB()
        Using frm As New frmSetup
            frm.Show()
            Assert.True(frm.gbAdmin.Enabled)
            ' Add User opens UserAddEdit modally; it is filled in and saved once it shows.
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   Dim ua As UserAddEdit = Application.OpenForms.OfType(Of UserAddEdit).FirstOrDefault
                                   If ua Is Nothing Then Return
                                   ' The timer is stopped before the fields are filled, so a later
                                   ' tick can't fill the still-open dialog again.
                                   t.Stop()
                                   ua.txtUserID.Text = "jdoe"
                                   ua.txtFirstName.Text = "John"
                                   ua.txtLastName.Text = "Doe"
                                   ua.txtPW.Text = "secret12"
                                   ua.txtReEnterPW.Text = "secret12"
                                   ua.btnUpdateUserInfo.PerformClick()
                               End Sub
            t.Start()
            ' PerformClick returns only after the modal UserAddEdit closes, so the checks below
            ' already see jdoe.
            frm.btnAddUser.PerformClick()
            frm.txtAssetType.Text = "Rifle"
            frm.btnAddAssetType.PerformClick()
            frm.txtQualification.Text = "Rifle Range"
            frm.btnAddQualification.PerformClick()
            frm.txtLocation.Text = "Vault"
            frm.btnAddLocation.PerformClick()

            ' The list's order isn't fixed, so it is sorted before comparing.
            Assert.Equal({"Admin", "jdoe"}, frm.lbUsers.Items.Cast(Of String).OrderBy(Function(s) s))
            Assert.Equal({"Rifle"}, frm.lbAssetTypes.Items.Cast(Of String))
            Assert.Equal({"Rifle Range"}, frm.lbQualifications.Items.Cast(Of String))
            Assert.Equal({"Vault"}, frm.lbLocations.Items.Cast(Of String))
            Assert.True(Globals.UserSec.LogIn("jdoe", "secret12").LoggedIn)
            ' Single requires exactly one qualification in the mobile database.
            Assert.Equal("Rifle Range", DBM.GetAllQualificationDefinitions.Single.Description)

            ' OK writes the settings, the connection string made from the server fields.
            frm.txtDBServerName.Text = "127.0.0.1,14330"
            frm.txtDBName.Text = "Armory"
            frm.txtDBUserID.Text = "sa"
            frm.txtDBPassWord.Text = "pw"
            frm.cboReaderType.SelectedItem = "L400"
            frm.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        ' The server, name, user and password fields map into Data Source, Initial Catalog, User
        ' ID and Password, and the reader type is saved from the combo box.
        Assert.Equal(("Data Source=127.0.0.1,14330;Initial Catalog=Armory;Persist Security Info=True;User ID=sa;Password=pw", "L400"),
                     (Global.Armory.My.Settings.SQLConnectionString, Global.Armory.My.Settings.ReaderType))
    End Sub

    <Fact>
    Public Sub Inventory_SavesAScanOfTwoTagFiles()
        Dim DBM As DBManager = SignInOnNewMobileDB()
        Dim Field As String = Path.Combine(Path.GetTempPath(), "ArmoryField" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Field)
        ' The reader picks up tag files from this folder through a process-wide variable; the
        ' class's collection keeps the tests that set it from overlapping.
        Environment.SetEnvironmentVariable("ARMORY_RFID_FIELD", Field)
        Global.Armory.My.Settings.ReaderType = "L400"
        Global.Armory.My.Settings.L400IPAddress = "127.0.0.1"
        ' SystemManager opens the database only when a connection string is set.
        Global.Armory.My.Settings.SQLConnectionString = "Data Source=127.0.0.1;Initial Catalog=Armory"
        DBM.InsertLocation("Vault")
        For Each Tag As String In {"E0040100000012AB", "E0040100000012AC"}
            ' The serial number comes from the tag's last four characters, for example
            ' "E0040100000012AB" gives Substring(12) "12AB", then "SN-12AB". Each tag file holds
            ' 128 zero bytes.
            Assert.True(DBM.InsertAssRec(New AssetRecord With {.Type = "HandGun", .TagID = Tag, .SerialNumber = "SN-" & Tag.Substring(12)}, ""))
            File.WriteAllBytes(Path.Combine(Field, Tag), New Byte(127) {})
        Next
        ' The SystemManager is built only after the settings and tag files are in place.
        Globals.SysMgr = New SystemManager

        Using frm As New frmInventory
            frm.Show()
            frm.cboLocation.SelectedItem = "Vault"
            frm.btnStartReader.PerformClick()
            Dim Until As Date = Now.AddSeconds(15)
            ' Messages are pumped for up to 15 seconds while both tags reach the list. A shortfall
            ' still saves, and the checks below fail on it.
            While frm.lvAssets.Items.Count < 2 AndAlso Now < Until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            frm.btnSave.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using

        ' Single requires exactly one master row, recorded by the signed-in Admin at the chosen
        ' location.
        Dim Master As DataRow = DBM.DA.ExecuteQuery("Select * from InventoryMaster").Tables(0).Rows.Cast(Of DataRow).Single
        Assert.Equal(("Admin", "Vault"), (Master("InventoriedBy").ToString, Master("Location").ToString))
        Dim Detail As DataTable = DBM.DA.ExecuteQuery("Select * from InventoryDetail Order By TagID").Tables(0)
        ' Both tags are saved, ordered by TagID, and each links to the one master's InventoryID.
        Assert.Equal({"E0040100000012AB", "E0040100000012AC"}, Detail.Rows.Cast(Of DataRow).Select(Function(r) r("TagID").ToString))
        Assert.All(Detail.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(Master("InventoryID").ToString, r("InventoryID").ToString))
    End Sub
End Class
