Imports NapexCommon

''' <summary>
''' Setup: the database, reader and handheld settings, written to My.Settings on OK. It opens at
''' first run, before any user or database exists, so it works from My.Settings and its own
''' DBManager. Administrators also keep users, asset types, qualifications and locations here, back
''' up the database and update inspection dates.
''' </summary>
Public Class frmSetup

    ''' <summary>
    ''' Stays 0 unless the caller sets SecUserId before showing the form; btnUpdateDates_Click
    ''' passes it on unchanged.
    ''' </summary>
    Private mSecUserId As Integer = 0
    ''' <summary>
    ''' The form's own DBManager, built in Load from the saved settings rather than from the text
    ''' boxes. Every list and admin change below goes through it, and btnOK_Click uses it only to
    ''' build the new connection string.
    ''' </summary>
    Private DBM As DBManager
    ''' <summary>
    ''' Kept in the same order as lbUsers, which shows only each UserID, so lbUsers.SelectedIndex
    ''' picks the User to edit. It is Nothing until LoadLists runs.
    ''' </summary>
    Private AppUsers As List(Of User)
    ''' <summary>
    ''' Kept in the same order as lbQualifications, which shows only each Description, so the
    ''' selected index finds the definition to remove.
    ''' </summary>
    Private QualDefs As List(Of QualificationDefinition)

    ''' <summary>
    ''' The signed-in user's _ID, passed on to frmUpdateDates for its inspection log entries.
    ''' </summary>
    Public Property SecUserId() As Integer
        Get
            Return mSecUserId
        End Get
        Set(ByVal value As Integer)
            mSecUserId = value
        End Set
    End Property

    ''' <summary>
    ''' Fills every control from My.Settings, then opens the database those settings name. Any
    ''' exception is shown in a message box, and the form still opens with whatever was filled so
    ''' far.
    ''' </summary>
    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtDBServerName.Text = My.Settings.DBServerName
            txtDBName.Text = My.Settings.DBName
            txtDBUserID.Text = My.Settings.DBUserID
            txtDBPassWord.Text = My.Settings.DBPassWord
            txtSQLCEFileLocation.Text = My.Settings.SQLCEFileLocation
            txtHandHeldPath.Text = My.Settings.HandHeldPath
            cboReaderType.SelectedItem = My.Settings.ReaderType
            txtS002ComPort.Text = My.Settings.S002ComPort
            txtL400IPAddress.Text = My.Settings.L400IPAddress
            ' Both antenna powers are shown as text here and turned back into integers by CInt in
            ' btnOK_Click.
            txtInventoryAntennaPower.Text = My.Settings.InventoryAntennaPower.ToString
            txtCheckOutWindowAntennaPower.Text = My.Settings.CheckOutWindowAntennaPower.ToString
            chkL400UseUSB.Checked = My.Settings.L400UseUSB
            chkIsBaseStation.Checked = My.Settings.IsBaseStation

            ' Same choice of database as SystemManager.New.
            If WORKING_DISCONNECTED Then
                DBM = New DBManager("Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
            Else
                DBM = New DBManager(My.Settings.SQLConnectionString)
            End If

            ' At first run nobody is signed in, and only the settings can be changed.
            gbAdmin.Enabled = UserSec IsNot Nothing AndAlso UserSec.CurrentUser IsNot Nothing AndAlso UserSec.CurrentUser.IsAdmin
            ' LoadLists runs only for an administrator, so for anyone else the four lists stay
            ' empty and AppUsers and QualDefs stay Nothing.
            If gbAdmin.Enabled Then
                LoadLists()
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds all four lists from the database. Every add, edit and delete handler calls it
    ''' afterwards, which keeps AppUsers and QualDefs in step with their list boxes. Asset types and
    ''' locations go in as DBManager returns them, and their delete handlers pass the shown text
    ''' back.
    ''' </summary>
    Private Sub LoadLists()
        AppUsers = DBM.GetAllAppUsers
        lbUsers.Items.Clear()
        For Each u As User In AppUsers
            lbUsers.Items.Add(u.UserID)
        Next
        lbAssetTypes.Items.Clear()
        lbAssetTypes.Items.AddRange(DBM.GetAllAssetTypes.ToArray)
        QualDefs = DBM.GetAllQualificationDefinitions
        lbQualifications.Items.Clear()
        For Each q As QualificationDefinition In QualDefs
            lbQualifications.Items.Add(q.Description)
        Next
        lbLocations.Items.Clear()
        lbLocations.Items.AddRange(DBM.GetAllLocations.ToArray)
    End Sub

    ''' <summary>
    ''' Copies every control back into My.Settings and saves once at the end. Any exception shows
    ''' the error and leaves the dialog open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            My.Settings.DBServerName = txtDBServerName.Text
            My.Settings.DBName = txtDBName.Text
            My.Settings.DBUserID = txtDBUserID.Text
            My.Settings.DBPassWord = txtDBPassWord.Text
            ' Built from the values just typed in; DBM itself stays on the database it opened in
            ' Load.
            My.Settings.SQLConnectionString = DBM.CreateConnectionString(txtDBServerName.Text, txtDBName.Text, txtDBUserID.Text, txtDBPassWord.Text)
            My.Settings.SQLCEFileLocation = txtSQLCEFileLocation.Text
            My.Settings.HandHeldPath = txtHandHeldPath.Text
            My.Settings.ReaderType = cboReaderType.Text
            My.Settings.S002ComPort = txtS002ComPort.Text
            My.Settings.L400IPAddress = txtL400IPAddress.Text
            ' CInt throws on text that is not a number, such as "abc", which lands in the catch
            ' before Save runs. It rounds "12.5" to even, so 12 is stored.
            My.Settings.InventoryAntennaPower = CInt(txtInventoryAntennaPower.Text)
            My.Settings.CheckOutWindowAntennaPower = CInt(txtCheckOutWindowAntennaPower.Text)
            My.Settings.L400UseUSB = chkL400UseUSB.Checked
            My.Settings.IsBaseStation = chkIsBaseStation.Checked
            My.Settings.Save()
            ' Globals took the handheld folder at start.
            HandHeldDirectory = My.Settings.HandHeldPath
            ' The caller sees OK only after Save has succeeded.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox("Error saving settings:  " & Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' My.Settings is left as it was, because no control value is copied.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The lists are reloaded whatever the dialog returns, so a cancelled add costs only a refresh.
    ''' </summary>
    Private Sub btnAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUser.Click
        Using frm As New UserAddEdit(UserSec)
            frm.ShowDialog()
        End Using
        LoadLists()
    End Sub

    Private Sub btnEditUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditUser.Click
        ' With nothing selected, SelectedIndex is -1, and indexing AppUsers with it would throw,
        ' so the click is ignored.
        If lbUsers.SelectedIndex < 0 Then Return
        Using frm As New UserAddEdit(AppUsers(lbUsers.SelectedIndex), UserSec)
            frm.ShowDialog()
        End Using
        LoadLists()
    End Sub

    Private Sub btnDeleteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteUser.Click
        Try
            If lbUsers.SelectedIndex < 0 Then Return
            ' lbUsers.Text is the selected UserID. It is used both in the question and as the key
            ' passed to DeleteUserByID.
            If MsgBox("Delete user " & lbUsers.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DBM.DeleteUserByID(lbUsers.Text)
                LoadLists()
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnAddAssetType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAssetType.Click
        Try
            ' Only a wholly empty box is ignored; text made only of spaces still reaches
            ' InsertAssetType.
            If txtAssetType.Text = "" Then Return
            ' The check box reaches the database as the integer 1 when checked and 0 when not.
            DBM.InsertAssetType(txtAssetType.Text, If(chkUseDates.Checked, 1, 0))
            txtAssetType.Text = ""
            LoadLists()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnDeleteAssetType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAssetType.Click
        Try
            If lbAssetTypes.SelectedIndex < 0 Then Return
            ' The asset type is removed by its shown text, not by its list position.
            DBM.DeleteAssetType(lbAssetTypes.Text)
            LoadLists()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnAddQualification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddQualification.Click
        Try
            If txtQualification.Text = "" Then Return
            Dim q As New QualificationDefinition
            q.Description = txtQualification.Text
            DBM.SaveQualificationDefinition(q)
            txtQualification.Text = ""
            LoadLists()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnDeleteQualification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteQualification.Click
        Try
            If lbQualifications.SelectedIndex < 0 Then Return
            ' Removal passes the QualificationDefinition object itself, found in QualDefs by the
            ' selected index.
            DBM.RemoveQualificationDefinition(QualDefs(lbQualifications.SelectedIndex))
            LoadLists()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnAddLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLocation.Click
        Try
            If txtLocation.Text = "" Then Return
            DBM.InsertLocation(txtLocation.Text)
            txtLocation.Text = ""
            LoadLists()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnDeleteLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteLocation.Click
        Try
            If lbLocations.SelectedIndex < 0 Then Return
            DBM.RemoveLocation(lbLocations.Text)
            LoadLists()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp.Click
        Using frm As New frmBackUp
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub btnUpdateDates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateDates.Click
        ' frmUpdateDates is given SysMgr rather than this form's DBM. It also gets this form's
        ' user id, which is 0 if none was set.
        Using frm As New frmUpdateDates(SysMgr)
            frm.SecUserId = SecUserId
            frm.ShowDialog()
        End Using
    End Sub
End Class
