Imports System.IO
Imports NapexCommon

''' <summary>
''' Check in / check out and tag association through their forms' own buttons, on the main database
''' (the SQL Server stand-in) and the L400 stand-in reading tag files in ARMORY_RFID_FIELD.
''' </summary>
<Collection("Armory My.Settings")>
Public Class FormTests

    ''' <summary>
    ''' A separate folder for each test instance, named with a GUID in "N" format (32 hex digits, no
    ''' hyphens). PutTag and File.Delete add and remove tags by creating and deleting files named
    ''' after the tag IDs in this folder.
    ''' </summary>
    Private ReadOnly Field As String = Path.Combine(Path.GetTempPath(), "ArmoryField" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Each tag is 16 hex digits, so Poll can parse it into one UInt64. Rifle2, Radio2 and Badge2
    ''' are fresh tags for the second item or for re-tagging. RifleR2 belongs to a second rifle.
    ''' </summary>
    Private Const Badge As String = "E004010000007788"
    Private Const Rifle As String = "E004010000005566"
    Private Const Rifle2 As String = "E004010000005567"
    Private Const Radio As String = "E004010000006677"
    Private Const Radio2 As String = "E004010000006678"
    Private Const Badge2 As String = "E004010000007789"
    Private Const Supervisor As String = "E004010000007799"
    Private Const RifleR2 As String = "E004010000009999"

    ''' <summary>A new main database, an empty RFID field before the L400 stand-in, and Admin signed in.</summary>
    Public Sub New()
        ' The Collection attribute puts these classes in one xUnit collection, so they never run
        ' in parallel. That matters because they all share My.Settings and Globals. Settings and
        ' the environment variable are set before SystemManager is built.
        Global.Armory.My.Settings.SQLConnectionString = NewDB()
        Global.Armory.My.Settings.ReaderType = "L400"
        Global.Armory.My.Settings.L400IPAddress = "127.0.0.1"
        Globals.WORKING_DISCONNECTED = False
        ' The folder exists, and starts empty, before the reader is told where it is.
        Directory.CreateDirectory(Field)
        Environment.SetEnvironmentVariable("ARMORY_RFID_FIELD", Field)
        Globals.SysMgr = New SystemManager
        Globals.UserSec = New UserSecurity(Global.Armory.My.Settings.SQLConnectionString, DataAccess.enumDBType.SQLServer)
        ' Admin must be saved and signed in before any form opens, so the forms have a current
        ' user.
        Globals.UserSec.SaveUser(New User("Admin", "12345678") With {.IsAdmin = True})
        Assert.True(Globals.UserSec.LogIn("Admin", "12345678").LoggedIn)
    End Sub

    Private Sub PutTag(ByVal TagID As String)
        ' The file's name is the tag ID. Its content is 128 bytes, since New Byte(127) has indices
        ' 0 to 127.
        File.WriteAllBytes(Path.Combine(Field, TagID), New Byte(127) {})
    End Sub

    ''' <summary>One poll of the L400 reader reporting these tags, handed to SystemManager from the reader's thread.</summary>
    Private Shared Sub Poll(ByVal ParamArray TagIDs() As String)
        ' Builds one L400TagReport per tag, in the order given, as a single read.
        Dim Reports As New List(Of RenleTro.RFID.TagSys.L400.L400TagReport)
        For Each TagID As String In TagIDs
            Reports.Add(New RenleTro.RFID.TagSys.L400.L400TagReport)
            ' On a little-endian machine, GetBytes puts the low byte first, so Reverse makes the
            ' high byte first. For example, "0102030405060708" becomes the bytes 01, 02, … 08.
            Reports.Last.SetTagData(BitConverter.GetBytes(Convert.ToUInt64(TagID, 16)).Reverse.ToArray)
        Next
        ' Runs on a pool thread, as the reader's callback would, and Poll returns at once. Its
        ' effect is only seen later, through WaitFor.
        Threading.Tasks.Task.Run(Sub() SysMgr.mL400Ctrl_RFIDTagsRead(SysMgr.L400Ctrl, Reports))
    End Sub

    ''' <summary>
    ''' Also used as a plain delay, with Function() Now &gt; Later.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(20)
        While Not Done() AndAlso Now < Until
            ' DoEvents lets form timers, Tick handlers and marshalled reader callbacks run on this
            ' thread while it waits. It checks every 20 ms.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' Done is checked once more, so a 20-second timeout fails here rather than passing
        ' silently.
        Assert.True(Done())
    End Sub

    Private Shared Sub StartReaderLink(ByVal Link As LinkLabel)
        ' LinkLabel has no PerformClick, so the protected OnLinkClicked is called through
        ' reflection. This raises LinkClicked for the label's first link, which must therefore
        ' exist.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
    End Sub

    <Fact>
    Public Sub CheckInOut_QualifiedEmployeeChecksOutARifleAndBackIn()
        Dim DBM As DBManager = SysMgr.DBMgr
        Assert.True(DBM.InsertEmployee(New EmployeeRecord With {.FirstName = "Ann", .LastName = "Lee", .Shift = "2", .TagID = Badge}))
        Assert.True(DBM.InsertEmployee(New EmployeeRecord With {.FirstName = "Sam", .LastName = "Ray", .Shift = "1", .EmployeeId = "9", .TagID = Supervisor, .Supervisor = True}))
        Assert.True(DBM.InsertAssRec(New AssetRecord With {.Type = "Rifle", .TagID = Rifle, .SerialNumber = "R-1", .Disposition = "I", .DateCheckedIn = #1/1/2024#,
            .InspectionDate1 = #1/2/2024#, .InspectionDate2 = #1/3/2024#, .InspectionDate3 = #1/4/2024#, .InserviceDate = #1/5/2020#}, ""))
        ' The rifle needs "Rifle Range", which Ann holds until 2030.
        DBM.DA.ExecuteNonQuery("Insert Into Qualifications (QualDescription) Values ('Rifle Range')")
        ' A cross join, run while the rifle is the only asset and Rifle Range the only
        ' qualification. It gives exactly one row. The radios are inserted afterwards so they need
        ' no qualification.
        DBM.DA.ExecuteNonQuery("Insert Into AssetQualXRef (AssetID, QualID) Select a._ID, q.QualID From Assets a, Qualifications q")
        ' Both employees, the badge holder and the supervisor, get Rifle Range until 12/31/2030.
        DBM.DA.ExecuteNonQuery("Insert Into EmployeeQualXRef (EmployeeID, QualID, ExpirationDate, DateQualified) Select e._ID, q.QualID, '12/31/2030', '1/1/2024' From Employees e, Qualifications q")
        For Each TagID As String In {Radio, Radio2}
            Assert.True(DBM.InsertAssRec(New AssetRecord With {.Type = "Radio", .TagID = TagID, .SerialNumber = TagID, .Disposition = "I", .DateCheckedIn = #1/1/2024#,
                .InspectionDate1 = #1/2/2024#, .InspectionDate2 = #1/3/2024#, .InspectionDate3 = #1/4/2024#, .InserviceDate = #1/5/2020#}, ""))
        Next
        ' The badge and rifle are in the field before the form opens. The employee record is read
        ' now so its DB_ID can be compared after saving.
        PutTag(Badge)
        PutTag(Rifle)
        Dim Ann As EmployeeRecord = DBM.GetEmployeeByTagID(Badge)

        Dim frm As New frmCheckInOut
        frm.Show()
        frm.btnCheckOut.PerformClick()
        ' A count of 1 means only the rifle is listed. The badge fills the name and tag labels
        ' instead.
        WaitFor(Function() frm.lvAssets.Items.Count = 1)
        Assert.Equal(("Ann Lee - 2", Badge), (frm.lblName.Text, frm.lblTagID.Text))
        ' With the badge gone, the rifle and a radio are read again and again; a radio laid down a second later is still read.
        File.Delete(Path.Combine(Field, Badge))
        PutTag(Radio)
        WaitFor(Function() frm.lvAssets.Items.Count = 2)
        Dim Later As Date = Now.AddSeconds(1)
        WaitFor(Function() Now > Later)
        PutTag(Radio2)
        ' Three items: the rifle, Radio and Radio2.
        WaitFor(Function() frm.lvAssets.Items.Count = 3)
        frm.btnSave.PerformClick()
        Dim Asset As AssetRecord = DBM.GetAssetByTagID(Rifle)
        ' Disposition "O" is the check-out state, and CurrentUserID holds the employee's DB_ID.
        ' The test never sets "Duty" for the purpose or the location.
        Assert.Equal(("O", Ann.DB_ID, "Duty", "Duty"), (Asset.Disposition, Asset.CurrentUserID, Asset.CheckedOutFor, Asset.CheckedOutLocation))
        ' The log's AssetID is text: the asset type, " - ", then the numeric ID.
        Assert.Equal(1, CInt(DBM.DA.ExecuteScalar("Select Count(*) From ActionLog Where Action = 'Item Checked OUT' And AssetID = 'Rifle - " & Asset.AssetID & "'")))

        ' "*" before her name makes Ann's saves wait for a supervisor's badge. When none comes within 30 s, one shown then is not read;
        ' Save pressed again reads it, in one poll with a radio once a wrong one has been refused.
        DBM.DA.ExecuteNonQuery("Update Employees Set FirstName = '*Ann' Where FirstName = 'Ann'")
        ' The field now holds Badge, Rifle, Radio and Radio2. Radio2 was never removed, so Check
        ' In lists three items.
        PutTag(Badge)
        frm.btnCheckIn.PerformClick()
        WaitFor(Function() frm.lvAssets.Items.Count = 3)
        ' Radio2 is left in the field.
        Array.ForEach({Badge, Rifle, Radio}, Sub(t) File.Delete(Path.Combine(Field, t)))
        ' Exactly one dialog must be answered. The supervisor poll is only sent after the Save
        ' click returns, and the one-second pause lets the form handle that late read.
        Assert.Equal(1, AnsweringDialogs(Sub()
                                             frm.btnSave.PerformClick()
                                             Poll(Supervisor)
                                             Later = Now.AddSeconds(1)
                                             WaitFor(Function() Now > Later)
                                         End Sub))
        PutTag(Badge)
        ' A WinForms timer, so its Tick runs on the UI thread while Save's dialog is open. It
        ' fires every 100 ms until the refusal message appears.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 If frm.lblMessage.Text.StartsWith("Must be a supervisor") OrElse frm.lblMessage.Text.StartsWith("Employee not found") Then
                                     ' Stopped first, so the swap below happens only once.
                                     tmr.Stop()
                                     File.Delete(Path.Combine(Field, Badge))
                                     ' Both tags come in one report: the supervisor, plus a radio
                                     ' that must not be handled during the dialog.
                                     Poll(Supervisor, Radio2)
                                 End If
                             End Sub
        tmr.Start()
        ' Reads that come while the supervisor's box is open are not handled inside it, nor after Save.
        Assert.Equal(1, AnsweringDialogs(Sub() frm.btnSave.PerformClick()))
        ' Stops the timer even if the message never matched.
        tmr.Stop()
        Later = Now.AddSeconds(1)
        WaitFor(Function() Now > Later)
        ' An empty list a second after the save shows that nothing read late was added again.
        Assert.Equal(0, frm.lvAssets.Items.Count)
        frm.Close()
        Asset = DBM.GetAssetByTagID(Rifle)
        ' CurrentUserID goes back to 0. AuthorizedBy is the supervisor's first name, last name,
        ' shift and employee ID, joined by " - ".
        Assert.Equal(("I", 0, "Sam Ray - 1 - 9"), (Asset.Disposition, Asset.CurrentUserID, Asset.AuthorizedBy))
        Assert.Equal(("I", "Sam Ray - 1 - 9"), (DBM.GetAssetByTagID(Radio2).Disposition, DBM.GetAssetByTagID(Radio2).AuthorizedBy))
        Assert.Equal(1, CInt(DBM.DA.ExecuteScalar("Select Count(*) From ActionLog Where Action Like '%Verifies%'")))
    End Sub

    <Fact>
    Public Sub TagAssociation_NewAndRetaggedAssetAndEmployeeFromTagsInTheField()
        Dim DBM As DBManager = SysMgr.DBMgr
        PutTag(Rifle)
        Dim frm As New frmTagAssociation
        frm.Show()
        ' The condition waits for the edit form to show the field's tag before the action fills it
        ' in.
        InDialog(Of frmEditAsset)(AddressOf frm.btnNewAsset.PerformClick, Function(ea) ea.lblTagID.Text = Rifle,
                                  Sub(ea)
                                      ea.txtSerialNumber.Text = "R-9"
                                      ea.cboAssetType.Text = "Rifle"
                                      ea.txtShift.Text = "3"
                                      ea.btnSave.PerformClick()
                                  End Sub)
        ' Only one tag is kept in the field at a time, so each dialog reads the intended one.
        File.Delete(Path.Combine(Field, Rifle))
        PutTag(Badge)
        frm.tabMain.SelectedTab = frm.tpEmployees
        InDialog(Of frmEditEmployee)(AddressOf frm.btnNewEmployee.PerformClick, Function(ee) ee.lblTagID.Text = Badge,
                                     Sub(ee)
                                         ee.txtFirstName.Text = "Ann"
                                         ee.txtLastName.Text = "Lee"
                                         ee.txtEmployeeID.Text = "77"
                                         ee.btnSave.PerformClick()
                                     End Sub)
        File.Delete(Path.Combine(Field, Badge))
        Assert.Equal({Rifle}, frm.lvAssets.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Assert.Equal({Badge}, frm.lvEmployees.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Dim Asset As AssetRecord = DBM.GetAssetByTagID(Rifle)
        ' The shift typed in the dialog is kept on the asset.
        Assert.Equal(("R-9", "Rifle", "3"), (Asset.SerialNumber, Asset.Type, Asset.Shift))
        Dim Ann As EmployeeRecord = DBM.GetEmployeeByTagID(Badge)
        Assert.Equal(("Ann", "Lee", "77"), (Ann.FirstName, Ann.LastName, Ann.EmployeeId))

        ' Newer records, so the first asset and employee are not the last added; Bob holds "Rifle Range".
        Assert.True(DBM.InsertAssRec(New AssetRecord With {.Type = "Rifle", .TagID = RifleR2, .SerialNumber = "R-2", .DateCheckedIn = #1/1/2024#, .InspectionDate1 = #1/2/2024#,
            .InspectionDate2 = #1/3/2024#, .InspectionDate3 = #1/4/2024#, .InserviceDate = #1/5/2020#}, ""))
        ' Added after the first employee, which therefore is no longer the last one added.
        Assert.True(DBM.InsertEmployee(New EmployeeRecord With {.FirstName = "Bob", .LastName = "Fox", .TagID = "E004010000008888"}))
        DBM.DA.ExecuteNonQuery("Insert Into Qualifications (QualDescription) Values ('Rifle Range')")
        ' Only the employee named Bob gets the qualification, so the table holds one row.
        DBM.DA.ExecuteNonQuery("Insert Into EmployeeQualXRef (EmployeeID, QualID, ExpirationDate, DateQualified) Select e._ID, q.QualID, '12/31/2030', '1/1/2024' From Employees e, Qualifications q Where e.FirstName = 'Bob'")

        ' The rifle is re-tagged: its semi-annual inspection is done today, it is given "Rifle Range", and a free tag is read.
        frm.tabMain.SelectedTab = frm.tpAssets
        ' Edit acts on the selected row, matched by its text, which is the tag ID.
        frm.lvAssets.Items.Cast(Of ListViewItem).First(Function(i) i.Text = Rifle).Selected = True
        PutTag(Rifle2)
        InDialog(Of frmEditAsset)(AddressOf frm.btnEditAsset.PerformClick, Function(ea) ea.lblTagID.Text = Rifle,
                                  Sub(ea)
                                      ' Together with the button below, these produce the
                                      ' QUARTERLY and SEMIANNUAL rows checked later, both dated
                                      ' today.
                                      ea.dtpInspectionDate1.Value = #1/2/2024#
                                      ea.btnInspectionDte3.PerformClick()
                                      StartReaderLink(ea.llStartReader)
                                      WaitFor(Function() ea.lblTagID.Text = Rifle2)
                                      ea.txtSerialNumber.Text = "R-9"
                                      ea.cboAssetType.Text = "Rifle"
                                      ' This database defines only one qualification, so item 0 is
                                      ' Rifle Range.
                                      ea.lvQualifications.Items(0).Checked = True
                                      ea.btnSave.PerformClick()
                                  End Sub)
        File.Delete(Path.Combine(Field, Rifle2))
        ' Re-tagged to the tag that R-2 holds, the rifle is refused and R-2 is left as it was.
        Dim R2 As AssetRecord = DBM.GetAssetByTagID(RifleR2)
        frm.lvAssets.Items.Cast(Of ListViewItem).First(Function(i) i.Text = Rifle2).Selected = True
        PutTag(RifleR2)
        InDialog(Of frmEditAsset)(AddressOf frm.btnEditAsset.PerformClick, Function(ea) ea.lblTagID.Text = Rifle2,
                                  Sub(ea)
                                      StartReaderLink(ea.llStartReader)
                                      WaitFor(Function() ea.lblTagID.Text = RifleR2)
                                      ea.btnSave.PerformClick()
                                  End Sub)
        File.Delete(Path.Combine(Field, RifleR2))
        Assert.Equal((R2.AssetID, R2.Shift), (DBM.GetAssetByTagID(RifleR2).AssetID, DBM.GetAssetByTagID(RifleR2).Shift))
        Assert.Null(DBM.GetAssetByTagID(Rifle))
        ' The same AssetID under the new tag: re-tagging keeps the record and does not create a
        ' new one.
        Assert.Equal((Asset.AssetID, "R-9"), (DBM.GetAssetByTagID(Rifle2).AssetID, DBM.GetAssetByTagID(Rifle2).SerialNumber))
        ' R-9 and R-2, so the refused save added no asset.
        Assert.Equal(2, CInt(DBM.DA.ExecuteScalar("Select Count(*) From Assets")))
        ' ExecuteScalar reads the first row. This is the only link here, so it belongs to the
        ' re-tagged rifle.
        Assert.Equal(Asset.AssetID, CInt(DBM.DA.ExecuteScalar("Select AssetID From AssetQualXRef")))
        Dim Logged As DataTable = DBM.DA.ExecuteQuery("Select InspectionType, InspectionDate From AssetInspectionLog Order By InspectionType").Tables(0)
        Assert.Equal({"QUARTERLY", "SEMIANNUAL"}, Logged.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
        Assert.All(Logged.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(Today, CDate(r(1)).Date))

        ' Ann is re-tagged with a free tag, keeping no qualification; Bob keeps his.
        frm.tabMain.SelectedTab = frm.tpEmployees
        frm.lvEmployees.Items.Cast(Of ListViewItem).First(Function(i) i.Text = Badge).Selected = True
        PutTag(Badge2)
        InDialog(Of frmEditEmployee)(AddressOf frm.btnEditEmployee.PerformClick, Function(ee) ee.lblTagID.Text = Badge,
                                     Sub(ee)
                                         StartReaderLink(ee.llStartReader)
                                         WaitFor(Function() ee.lblTagID.Text = Badge2)
                                         ee.btnSave.PerformClick()
                                     End Sub)
        frm.Close()
        Assert.Null(DBM.GetEmployeeByTagID(Badge))
        Assert.Equal((Ann.DB_ID, "Ann"), (DBM.GetEmployeeByTagID(Badge2).DB_ID, DBM.GetEmployeeByTagID(Badge2).FirstName))
        ' The one remaining row is Bob's, so his qualification survived the other employee's
        ' re-tag.
        Assert.Equal(1, CInt(DBM.DA.ExecuteScalar("Select Count(*) From EmployeeQualXRef")))
        ' A new employee with a tag that another holds is refused.
        Assert.False(SysMgr.SaveEmployee(New EmployeeRecord With {.FirstName = "Cy", .TagID = Badge2}, ""))
        ' The refused save added no row.
        Assert.Equal(2, CInt(DBM.DA.ExecuteScalar("Select Count(*) From Employees")))
    End Sub

    ''' <summary>
    ''' The dates screen that Edit Employee opens for a checked qualification: it expires four years
    ''' after the date qualified, today by default.
    ''' </summary>
    <Fact>
    Public Sub QualificationDates_ExpireFourYearsAfterTheDateQualified()
        Using QD As New frmEmployeeQualDates(New UserQualification(1) With {.QualDescription = "Rifle Range"})
            QD.Show()
            ' With no change, the expiry is today plus four years.
            Assert.Equal(Today.AddYears(4), QD.dtpExpiration.Value.Date)
            QD.dtpQualDate.Value = #1/1/2024#
            ' Changed twice, so the expiry follows the latest date: 3/1/2024 plus four years gives
            ' 3/1/2028.
            QD.dtpQualDate.Value = #3/1/2024#
            QD.btnDone.PerformClick()
            Assert.Equal((#3/1/2024#, #3/1/2028#), (QD.UserQual.DateQualified.Date, QD.UserQual.ExpirationDate.Date))
        End Using
    End Sub
End Class
