Imports System.IO
Imports NapexCommon

''' <summary>
''' Check in / check out and tag association through their forms' own buttons, on the main database
''' (the SQL Server stand-in) and the L400 stand-in reading tag files in ARMORY_RFID_FIELD.
''' </summary>
<Collection("Armory My.Settings")>
Public Class FormTests

    Private ReadOnly Field As String = Path.Combine(Path.GetTempPath(), "ArmoryField" & Guid.NewGuid.ToString("N"))
    Private Const Badge As String = "E004010000007788"
    Private Const Rifle As String = "E004010000005566"

    ''' <summary>A new main database, an empty RFID field before the L400 stand-in, and Admin signed in.</summary>
    Public Sub New()
        Global.Armory.My.Settings.SQLConnectionString = NewDB()
        Global.Armory.My.Settings.ReaderType = "L400"
        Global.Armory.My.Settings.L400IPAddress = "127.0.0.1"
        Globals.WORKING_DISCONNECTED = False
        Directory.CreateDirectory(Field)
        Environment.SetEnvironmentVariable("ARMORY_RFID_FIELD", Field)
        Globals.SysMgr = New SystemManager
        Globals.UserSec = New UserSecurity(Global.Armory.My.Settings.SQLConnectionString, DataAccess.enumDBType.SQLServer)
        Globals.UserSec.SaveUser(New User("Admin", "12345678") With {.IsAdmin = True})
        Assert.True(Globals.UserSec.LogIn("Admin", "12345678").LoggedIn)
    End Sub

    Private Sub PutTag(ByVal TagID As String)
        File.WriteAllBytes(Path.Combine(Field, TagID), New Byte(127) {})
    End Sub

    Private Shared Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(20)
        While Not Done() AndAlso Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(Done())
    End Sub

    <Fact>
    Public Sub CheckInOut_QualifiedEmployeeChecksOutARifleAndBackIn()
        Dim DBM As DBManager = SysMgr.DBMgr
        Assert.True(DBM.InsertEmployee(New EmployeeRecord With {.FirstName = "Ann", .LastName = "Lee", .Shift = "2", .TagID = Badge}))
        Assert.True(DBM.InsertAssRec(New AssetRecord With {.Type = "Rifle", .TagID = Rifle, .SerialNumber = "R-1", .Disposition = "I", .DateCheckedIn = #1/1/2024#,
            .InspectionDate1 = #1/2/2024#, .InspectionDate2 = #1/3/2024#, .InspectionDate3 = #1/4/2024#, .InserviceDate = #1/5/2020#}, ""))
        ' The rifle needs "Rifle Range", which Ann holds until 2030.
        DBM.DA.ExecuteNonQuery("Insert Into Qualifications (QualDescription) Values ('Rifle Range')")
        DBM.DA.ExecuteNonQuery("Insert Into AssetQualXRef (AssetID, QualID) Select a._ID, q.QualID From Assets a, Qualifications q")
        DBM.DA.ExecuteNonQuery("Insert Into EmployeeQualXRef (EmployeeID, QualID, ExpirationDate, DateQualified) Select e._ID, q.QualID, '12/31/2030', '1/1/2024' From Employees e, Qualifications q")
        PutTag(Badge)
        PutTag(Rifle)
        Dim Ann As EmployeeRecord = DBM.GetEmployeeByTagID(Badge)

        Dim frm As New frmCheckInOut
        frm.Show()
        frm.btnCheckOut.PerformClick()
        WaitFor(Function() frm.lvAssets.Items.Count = 1)
        Assert.Equal(("Ann Lee - 2", Badge), (frm.lblName.Text, frm.lblTagID.Text))
        frm.btnSave.PerformClick()
        Dim Asset As AssetRecord = DBM.GetAssetByTagID(Rifle)
        Assert.Equal(("O", Ann.DB_ID, "Duty", "Duty"), (Asset.Disposition, Asset.CurrentUserID, Asset.CheckedOutFor, Asset.CheckedOutLocation))
        Assert.Equal(1, CInt(DBM.DA.ExecuteScalar("Select Count(*) From ActionLog Where Action = 'Item Checked OUT' And AssetID = 'Rifle - " & Asset.AssetID & "'")))

        frm.btnCheckIn.PerformClick()
        WaitFor(Function() frm.lvAssets.Items.Count = 1)
        frm.btnSave.PerformClick()
        frm.Close()
        Asset = DBM.GetAssetByTagID(Rifle)
        Assert.Equal(("I", 0), (Asset.Disposition, Asset.CurrentUserID))
    End Sub

    <Fact>
    Public Sub TagAssociation_NewAssetAndNewEmployeeFromTagsInTheField()
        PutTag(Rifle)
        Dim frm As New frmTagAssociation
        frm.Show()
        ' New Asset and New Employee open their dialogs modally; each is filled in and saved once its tag shows.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim ea As frmEditAsset = Application.OpenForms.OfType(Of frmEditAsset).FirstOrDefault
                               If ea IsNot Nothing AndAlso ea.lblTagID.Text = Rifle Then
                                   t.Stop()
                                   ea.txtSerialNumber.Text = "R-9"
                                   ea.cboAssetType.Text = "Rifle"
                                   ea.txtShift.Text = "3"
                                   ea.btnSave.PerformClick()
                               End If
                               Dim ee As frmEditEmployee = Application.OpenForms.OfType(Of frmEditEmployee).FirstOrDefault
                               If ee IsNot Nothing AndAlso ee.lblTagID.Text = Badge Then
                                   t.Stop()
                                   ee.txtFirstName.Text = "Ann"
                                   ee.txtLastName.Text = "Lee"
                                   ee.txtEmployeeID.Text = "77"
                                   ee.btnSave.PerformClick()
                               End If
                           End Sub
        t.Start()
        frm.btnNewAsset.PerformClick()
        File.Delete(Path.Combine(Field, Rifle))
        PutTag(Badge)
        t.Start()
        frm.tabMain.SelectedTab = frm.tpEmployees
        frm.btnNewEmployee.PerformClick()
        t.Stop()

        Assert.Equal({Rifle}, frm.lvAssets.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Assert.Equal({Badge}, frm.lvEmployees.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        frm.Close()
        Dim Asset As AssetRecord = SysMgr.DBMgr.GetAssetByTagID(Rifle)
        Assert.Equal(("R-9", "Rifle", "3"), (Asset.SerialNumber, Asset.Type, Asset.Shift))
        Dim Ann As EmployeeRecord = SysMgr.DBMgr.GetEmployeeByTagID(Badge)
        Assert.Equal(("Ann", "Lee", "77"), (Ann.FirstName, Ann.LastName, Ann.EmployeeId))
    End Sub
End Class
