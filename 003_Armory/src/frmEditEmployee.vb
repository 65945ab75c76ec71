' Runs a Windows form for creating or editing an employee record whose identity is an RFID tag ID,
' along with the employee's qualifications. On load it picks one of two reader controllers (L400
' or S002) from settings and starts it. It then subscribes to the system manager's tag events and
' fills the controls from the record it was given. Reader status changes and tag reads can arrive
' off the UI thread, so they are re-posted to it with BeginInvoke before any control is touched. A
' scanned tag is shown in lblTagID and checked against the database; saving writes the record and
' then its checked qualifications through Globals.SysMgr and closes the form. Closing removes the
' tag handlers and shuts the active reader down.
Imports RenleTro
Imports RenleTro.RFID
Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.S002
Imports RenleTro.RFID.TagSys.L400
Public Class frmEditEmployee
    ''' <summary>
    ''' Created by StartUpSystem only when the reader type is L400 and left Nothing otherwise, so
    ''' the code paths that use it all sit behind a Reader_Type check.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors, toggled between 0 and 1 by the flash timer; FlashRFIDScanning
    ''' resets it to 0 each time flashing starts.
    ''' </summary>
    Private mScanFlashState As Int32 = 0
    ''' <summary>
    ''' The two colours the status label alternates between while scanning; entry 0 is also the
    ''' colour left behind when flashing stops.
    ''' </summary>
    Private mScanFlashColors() As System.Drawing.Color = {Color.LimeGreen, Color.LightGreen}

    ''' <summary>
    ''' The record being edited; set only by the constructor that takes a record, otherwise created
    ''' fresh in btnSave_Click.
    ''' </summary>
    Private CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' True only through the parameterless constructor; it makes Load turn on auto scanning and
    ''' title the form as a new employee.
    ''' </summary>
    Private StartRF As Boolean
    ''' <summary>
    ''' Hex text of the last accepted tag, which HandleTagRead compares against to report repeated
    ''' reads as duplicates.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Numeric form of the most recent tag seen, duplicates included; Button1 reads the badge from
    ''' it, and btnSave fills it from the record's hex TagID while it is still zero.
    ''' </summary>
    Private LastTagUint As UInt64
    Private EditOnly As Boolean
    Private AllHandGunSerialNumbers As List(Of String)
    ''' <summary>
    ''' Stays True until Load has filled everything, so the ItemCheck handler does not open the
    ''' dates dialog for items checked during loading.
    ''' </summary>
    Private FormIsLoading As Boolean = True
    ''' <summary>
    ''' Backing field of IsAdmin; Load enables the editing controls only when it is True.
    ''' </summary>
    Private mIsAdmin As Boolean = False
    ''' <summary>
    ''' Suffix added to the window title in Load; stays empty for admins.
    ''' </summary>
    Private ViewOnly As String = ""
    ''' <summary>
    ''' Guards FormClosing so the unsubscribe and shutdown run once even if closing is raised again.
    ''' </summary>
    Private booIsClosing As Boolean

    ''' <summary>
    ''' Edit mode keeps the given record, whose fields Load copies into the controls; StartRF stays
    ''' False, so Load does not switch the reader to auto scanning.
    ''' </summary>
    Public Sub New(ByVal EmpRec As EmployeeRecord)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CurrentEmployee = EmpRec
        EditOnly = True

    End Sub

    ''' <summary>
    ''' New-employee mode, where StartRF makes Load turn on auto scanning so the first scanned tag
    ''' can be assigned.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StartRF = True

    End Sub

    ''' <summary>
    ''' Load reads this once to set the title suffix and enable controls, so a value set after the
    ''' form has loaded does not change them.
    ''' </summary>
    Public Property IsAdmin() As Boolean
        Get
            Return mIsAdmin

        End Get
        Set(ByVal value As Boolean)
            mIsAdmin = value
        End Set
    End Property

    Private Sub frmEditEmployee_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not booIsClosing Then
            booIsClosing = True

            ' Removes the handlers added in Load so later tag events from the shared system
            ' manager no longer reach this form.
            RemoveHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            RemoveHandler Globals.SysMgr.TagData, AddressOf sysmgr_HandleTagData
            ' Shuts down whichever controller StartUpSystem registered on the system manager for
            ' the current reader type.
            Select Case Globals.SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    Globals.SysMgr.L400Ctrl.Shutdown()
                    RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange

                Case SystemManager.ReaderType.S002
                    Globals.SysMgr.S002Ctrl.Shutdown()
            End Select

        End If

    End Sub

    Private Sub frmEditEmployee_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Runs first because it sets Globals.SysMgr.Reader_Type and creates the controller
            ' that EnableRFIDReader below relies on.
            Me.StartUpSystem()

            AddHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead

            ' The system manager will call this routine if the Tag Scan resulted
            ' in reading 'UserData' from the tag
            AddHandler Globals.SysMgr.TagData, AddressOf sysmgr_HandleTagData

            If Not Me.IsAdmin Then ViewOnly = " - View Only"
            ' Only a new employee turns on auto scanning here; in edit mode the llStartReader link
            ' does it.
            If Me.StartRF Then
                EnableRFIDReader()
                Me.Text = "New Employee" + ViewOnly

            Else
                Me.Text = "Edit Employee" + ViewOnly
            End If
            If Me.CurrentEmployee IsNot Nothing Then
                Me.txtFirstName.Text = Me.CurrentEmployee.FirstName
                Me.txtLastName.Text = Me.CurrentEmployee.LastName
                Me.lblTagID.Text = Me.CurrentEmployee.TagID
                Me.cboHandGunSerialNumber.Text = CurrentEmployee.HandGunSerialNumber
                Me.txtEmployeeID.Text = Me.CurrentEmployee.EmployeeId
                Me.txtShift.Text = Me.CurrentEmployee.Shift

                ' Qualifications are reloaded from the database by DB_ID rather than taken from
                ' the passed record, so LoadQualifications works from the stored set.
                Me.CurrentEmployee.Qualifications = Globals.SysMgr.DBMgr.GetAllEmployeeQualifications(Me.CurrentEmployee.DB_ID)

                Me.chkSuperVisor.Checked = CurrentEmployee.Supervisor

                ' LoadQualifications builds one item per known definition and checks those
                ' matching by QualID; the loop below matches again by description text and copies
                ' the expiration date into the item's tag object.
                Me.LoadQualifications()

                Dim QDef As UserQualification = Nothing
                For Each Qual As UserQualification In Me.CurrentEmployee.Qualifications
                    For Each li As ListViewItem In Me.lvQualifications.Items
                        If Qual.QualDescription = li.Text Then
                            QDef = DirectCast(li.Tag, UserQualification)
                            QDef.ExpirationDate = Qual.ExpirationDate

                            ' Checking raises ItemCheck, but FormIsLoading is still True, so no
                            ' dates dialog opens.
                            li.Checked = True
                        End If
                    Next
                Next
            Else
                Me.LoadQualifications()

            End If

            ' These become the dropdown choices; the combo Text set above does not depend on them,
            ' so a serial that is not among them still shows.
            AllHandGunSerialNumbers = Globals.SysMgr.DBMgr.GetAllHandGunSerialNumbers
            For Each str As String In AllHandGunSerialNumbers
                Me.cboHandGunSerialNumber.Items.Add(str)

            Next
            ' Only direct children of the form are switched; controls placed inside containers
            ' keep their designer state.
            For Each ctrl As Control In Me.Controls
                If TypeOf (ctrl) Is TextBox Then ctrl.Enabled = Me.mIsAdmin
                If TypeOf (ctrl) Is Button Then ctrl.Enabled = Me.mIsAdmin
                If TypeOf (ctrl) Is ListView Then ctrl.Enabled = Me.mIsAdmin
                If TypeOf (ctrl) Is ComboBox Then ctrl.Enabled = Me.mIsAdmin
                If TypeOf (ctrl) Is DateTimePicker Then ctrl.Enabled = Me.mIsAdmin
                If TypeOf (ctrl) Is CheckBox Then ctrl.Enabled = Me.mIsAdmin
            Next
            ' Button1 stays usable for everyone, so a view-only user can still read a badge.
            Me.Button1.Enabled = True

            ' From here on, checking a qualification opens the dates dialog.
            Me.FormIsLoading = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#Region "Startup"

    ''' <summary>
    ''' Any ReaderType setting other than "L400", an empty one included, falls back to S002. The
    ''' chosen controller is created, given a StatusChange handler, started and stored on
    ''' Globals.SysMgr, where FormClosing finds it. Exceptions are shown in a message box and
    ''' swallowed.
    ''' </summary>
    Private Sub StartUpSystem()
        Try
            Dim ReaderType As String = My.Settings.ReaderType
            Select Case ReaderType
                Case "S002"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case "L400"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select
            Select Case Globals.SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    ' Configured for ISO 15693 tags, with the antenna power taken from settings.
                    Dim cfg As New L400.RFConfiguration(L400.TagType.iso15693Tag, 1UI, 1UI, My.Settings.InventoryAntennaPower)
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, cfg)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    Globals.SysMgr.L400Ctrl = mL400Ctrl
                    Exit Select

                Case SystemManager.ReaderType.S002

                    ' An empty port setting falls back to "Com3".
                    If Not String.IsNullOrEmpty(My.Settings.S002ComPort) Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)

                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange

                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    End If

                    mS002Ctrl.Start()
                    Globals.SysMgr.S002Ctrl = mS002Ctrl

                    ' The S002 label is set to On-Line straight away rather than waiting for a
                    ' StatusChange event.
                    UpdateS002State(S002Controller.ReaderTask.Idle)

                Case Else
                    ' Not reached while the first Select assigns one of the two handled types.
                    Throw New Exception("Reader Type is unknown")
            End Select

        Catch ex As Exception
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))

        End Try
    End Sub

#End Region

#Region "Load"
    ''' <summary>
    ''' Each list item carries a fresh UserQualification in its Tag, so later edits change these
    ''' objects rather than the employee's list. Dates are copied only when the employee already
    ''' holds that QualID. On error the list may be partly filled, and the failure is only logged.
    ''' </summary>
    Private Sub LoadQualifications()
        Dim lvi As ListViewItem = Nothing
        Try

            Dim allQualifications As List(Of QualificationDefinition) = Globals.SysMgr.DBMgr.GetAllQualificationDefinitions
            For Each qualDef As QualificationDefinition In allQualifications
                lvi = New ListViewItem(qualDef.Description)

                Dim qual As New UserQualification(qualDef.QualID, "")
                qual.QualDescription = qualDef.Description

                If Me.CurrentEmployee IsNot Nothing AndAlso Me.CurrentEmployee.Qualifications IsNot Nothing Then

                    For Each uq As UserQualification In Me.CurrentEmployee.Qualifications
                        If uq.QualID = qual.QualID Then

                            lvi.Checked = True

                            qual.DateQualified = uq.DateQualified
                            qual.ExpirationDate = uq.ExpirationDate

                        End If
                    Next

                End If

                ' btnSave and ItemCheck read and replace this Tag object, so every item must hold
                ' a UserQualification.
                lvi.Tag = qual
                Me.lvQualifications.Items.Add(lvi)

            Next
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.MediumLevel, "Error Loading Qualifications in edit Asset screen:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

#End Region

#Region "RF Routines"

#Region "RFID Routines"
    ' These routines handle updating the status of the RFID reader to the display panel
    Private Sub UpdateL400State(ByVal Status As L400Controller.ReaderTask)
        ' Flashing stops before the colours are set, so a stopped timer cannot overwrite them. For
        ' AutoInventory it starts at the end and alternates over the LimeGreen set here.
        If Status <> L400Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(False)
        ' Maps each reader task to label text and colours: yellow while initializing, white on red
        ' for errors, stops and unknown codes, and black on lime green otherwise.
        Select Case Status
            Case L400Controller.ReaderTask.AutoInventory ' 4
                Me.tsslReaderStatus.Text = "(( Scanning ))"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen

            Case L400Controller.ReaderTask.Errored ' 255
                Me.tsslReaderStatus.Text = "Error"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
                ' An Errored reader is restarted at once. An L400 that reports Stopped is also
                ' restarted, while an S002 that is Stopped is only shown as stopped.
                mL400Ctrl.Shutdown()
                mL400Ctrl.Start()


            Case L400Controller.ReaderTask.GetReaderStatus ' 8
                Me.tsslReaderStatus.Text = "Getting Status"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen

            Case L400Controller.ReaderTask.Idle ' 0
                Me.tsslReaderStatus.Text = "On-Line"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen


            Case L400Controller.ReaderTask.Initializing ' 1
                Me.tsslReaderStatus.Text = "Initializing"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.Yellow

            Case L400Controller.ReaderTask.Stopped ' 254
                Me.tsslReaderStatus.Text = "Stopped"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
                ' Restarted without a Shutdown first, unlike the Errored case.
                mL400Ctrl.Start()

            Case Else
                ' Unknown tasks show their numeric value; a value of 9, for example, displays "? 9
                ' ?".
                Me.tsslReaderStatus.Text = "? " + CInt(Status).ToString + " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red

        End Select
        If Status = L400Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(True)
    End Sub

    ''' <summary>
    ''' The controller may raise this off the UI thread. BeginInvoke re-posts the same handler to
    ''' the UI thread without waiting, so UpdateL400State always runs there. Exceptions are logged,
    ''' not shown.
    ''' </summary>
    Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), sender, Status)
            Else
                UpdateL400State(Status)
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.LowLevel, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub

    Private Sub UpdateS002State(ByVal Status As S002Controller.ReaderTask)
        ' Flashing stops for every status except AutoInventory and restarts after the colours are
        ' set for it, in the same order as UpdateL400State.
        If Status <> S002Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(False)
        Select Case Status
            Case S002Controller.ReaderTask.AutoInventory ' 5
                Me.tsslReaderStatus.Text = "(( Scanning ))"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen

            Case S002Controller.ReaderTask.Errored ' 255
                Me.tsslReaderStatus.Text = "Error"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
                ' Same Shutdown-then-Start sequence as the L400 Errored case.
                mS002Ctrl.Shutdown()
                mS002Ctrl.Start()

            Case S002Controller.ReaderTask.GetReaderStatus ' 8
                Me.tsslReaderStatus.Text = "Getting Status"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen

            Case S002Controller.ReaderTask.Idle ' 0
                Me.tsslReaderStatus.Text = "On-Line"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen


            Case S002Controller.ReaderTask.Initializing ' 1
                Me.tsslReaderStatus.Text = "Initializing"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.Yellow

            Case S002Controller.ReaderTask.Stopped ' 254
                Me.tsslReaderStatus.Text = "Stopped"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red

            Case Else
                Me.tsslReaderStatus.Text = "? " + CInt(Status).ToString + " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red

        End Select
        If Status = S002Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(True)
    End Sub

    ''' <summary>
    ''' Marshals S002 status changes to the UI thread in the same way as the L400 handler.
    ''' </summary>
    Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), Sender, Status)
            Else
                UpdateS002State(Status)
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.LowLevel, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub

    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        ' Starting from state 0, the first tick shows LightGreen (index 1) and the next LimeGreen
        ' (index 0), so each colour lasts one 500 ms interval.
        mScanFlashState = mScanFlashState Xor &H1 ' Flip bit zero 
        Me.tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    ''' <summary>
    ''' True restarts the timer from state 0. False stops it and restores LimeGreen, which the
    ''' caller may then overwrite.
    ''' </summary>
    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State Then
            mScanFlashState = 0
            Me.tmrScanFlasher.Interval = 500
            Me.tmrScanFlasher.Enabled = True
        Else
            Me.tmrScanFlasher.Enabled = False
            Me.tsslReaderStatus.BackColor = mScanFlashColors(0)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The controller is chosen by Reader_Type, and anything not L400 is treated as S002.
    ''' AutoScanning is written only when it would change, and DoEvents then lets pending UI
    ''' messages be processed.
    ''' </summary>
    Private Sub EnableRFIDReader()

        If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
            If Not mL400Ctrl.AutoScanning Then
                mL400Ctrl.AutoScanning = True
                My.Application.DoEvents()
            End If

        Else
            If Not mS002Ctrl.AutoScanning Then
                mS002Ctrl.AutoScanning = True
                My.Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror of EnableRFIDReader, turning auto scanning off only when it is on.
    ''' </summary>
    Private Sub DisableRFIDReader()

        If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
            If mL400Ctrl.AutoScanning Then
                mL400Ctrl.AutoScanning = False
                My.Application.DoEvents()
            End If
        Else
            If mS002Ctrl.AutoScanning Then
                mS002Ctrl.AutoScanning = False
                My.Application.DoEvents()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Tag events from the system manager are re-posted to the UI thread like the status handlers
    ''' and handed to HandleTagRead without user data.
    ''' </summary>
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), TagID)
            Else
                HandleTagRead(TagID)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)


        End Try

    End Sub

    ''' <summary>
    ''' The same marshalling for reads that carried user memory, which is passed on to
    ''' HandleTagRead.
    ''' </summary>
    Private Sub sysmgr_HandleTagData(ByVal TagID As ULong, Optional ByVal UserMem() As Byte = Nothing)
        Try
            If Me.InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDataDelegate(AddressOf sysmgr_HandleTagData), TagID, UserMem)
            Else
                HandleTagRead(TagID, UserMem)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Shows a newly scanned tag and checks whether it is already assigned; a free tag stops auto
    ''' scanning. Errors are only logged.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong, Optional ByVal UserMem() As Byte = Nothing)
        Dim EmpRec As EmployeeRecord
        Dim strTagID As String = ""
        Try
            ' Stored before the checks, so even a zero or duplicate read updates what Button1 will
            ' read.
            LastTagUint = TagID

            ' Sixteen upper-case hex digits, so 255 becomes "00000000000000FF"; this is the form
            ' stored as TagID and looked up in the database.
            strTagID = TagID.ToString("X16")

            ' Zero is the only ULong below 1, so only a zero ID is ignored.
            If TagID < 1 Then Exit Sub ' Ignore the tag if it is incomplete
            ' If we have just read a tag, then don't re-read it again
            ' We will wait until a new tag is read
            If strTagID = LastTagID Then
                Me.lblStatusMessage.Text = "Duplicate Tag"
                Exit Sub
            End If
            ' Remembered only after the duplicate check, so a different tag is accepted next and a
            ' later repeat of this one is reported as a duplicate.
            LastTagID = strTagID

            lblTagID.Text = strTagID

            lblStatusMessage.Text = "Found Tag"

            ' Check to see if this ID is already in use
            If Globals.SysMgr.DBMgr.EmployeeExists(strTagID) Then

                ' The fields are overwritten with the tag owner's details while lblTagID keeps
                ' this tag.
                EmpRec = Globals.SysMgr.DBMgr.GetEmployeeByTagID(strTagID)

                If EmpRec IsNot Nothing Then

                    Me.txtFirstName.Text = EmpRec.FirstName
                    txtLastName.Text = EmpRec.LastName
                    txtEmployeeID.Text = EmpRec.EmployeeId
                    cboHandGunSerialNumber.Text = EmpRec.HandGunSerialNumber
                    txtShift.Text = EmpRec.Shift

                    Dim msg As String = ""
                    If msg <> "" Then MsgBox(msg)

                End If

                lblStatusMessage.Text = "This tag is already in use.  Please use a different tag"

            Else ' New Tag goes here

                ' Kill the reader

                DisableRFIDReader()
                ' A new record holding the free tag is put on the system manager; this form's
                ' CurrentEmployee is not changed, and btnSave takes the tag from lblTagID.
                Globals.SysMgr.CurrentEmployee = New EmployeeRecord
                Globals.SysMgr.CurrentEmployee.TagID = strTagID

            End If

        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.LowLevel, "Error in HandleTagRead {0}", ex.Message)


        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Saves in two stages: the employee record through Globals.SysMgr.SaveEmployee, then the
    ''' qualification links under the resulting database ID. Unchecked items are removed one by one,
    ''' while checked ones go in a single SaveEmployeeQualifications call. The form closes after
    ''' either save outcome; only the two validation exits keep it open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim errMsg As String = ""
        Dim strQualIDs As String
        Dim strQualDesc As String
        Dim newRecord As String
        Dim cWriteTag As Boolean = False
        Dim EmpID As Integer

        Try


            If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002 Then
                cWriteTag = False
            Else
                cWriteTag = True
            End If

            ' Every save needs a tag, and lblTagID is the only place the stored TagID comes from.
            If lblTagID.Text = "" Then
                MsgBox("Please Scan a tag before attempting to save data")
                Exit Sub
            End If


            If CurrentEmployee IsNot Nothing Then

                ' For an existing employee, a changed tag must not belong to anyone else; keeping
                ' the same tag skips the lookup.
                If CurrentEmployee.TagID <> Me.lblTagID.Text Then
                    If Globals.SysMgr.DBMgr.EmployeeExists(Me.lblTagID.Text) Then
                        MsgBox("Can't save -  This tag already exists")
                        Exit Sub
                    End If
                End If

            Else

                ' DB_ID 0 marks a new record, which makes the code after the save fetch the ID
                ' with GetLastEmployeeIDAdded.
                CurrentEmployee = New EmployeeRecord
                CurrentEmployee.DB_ID = 0

            End If
            ' Gives Button1 a tag to read when nothing was scanned, by parsing the record's hex
            ' TagID; "00000000000000FF", for example, gives 255.
            If Me.LastTagUint = 0 Then Me.LastTagUint = Convert.ToUInt64(CurrentEmployee.TagID, 16)
            CurrentEmployee.TagID = Me.lblTagID.Text
            CurrentEmployee.FirstName = Me.txtFirstName.Text
            CurrentEmployee.LastName = Me.txtLastName.Text
            CurrentEmployee.HandGunSerialNumber = Me.cboHandGunSerialNumber.Text
            CurrentEmployee.EmployeeId = Me.txtEmployeeID.Text
            CurrentEmployee.Shift = Me.txtShift.Text
            CurrentEmployee.Supervisor = Me.chkSuperVisor.Checked

            ' FirearmsInstructor comes from whether the item with that description is checked,
            ' compared case-insensitively through ToUpper.
            Dim tstFirearmsInstructor As Boolean = False
            For Each li As ListViewItem In Me.lvQualifications.Items
                If li.Text.ToUpper = "FIREARMS INSTRUCTOR" AndAlso li.Checked = True Then
                    tstFirearmsInstructor = True
                End If
            Next
            If tstFirearmsInstructor Then
                CurrentEmployee.FirearmsInstructor = True
            Else
                CurrentEmployee.FirearmsInstructor = False
            End If
            If Globals.SysMgr.SaveEmployee(CurrentEmployee, errMsg) Then

                ' A saved employee keeps its own DB_ID; a new one takes its ID from
                ' GetLastEmployeeIDAdded after the save.
                If CurrentEmployee.DB_ID > 0 Then
                    EmpID = CurrentEmployee.DB_ID

                Else
                    EmpID = Globals.SysMgr.DBMgr.GetLastEmployeeIDAdded
                End If


                ' Every item's Tag object is stamped with the employee ID, checked or not, before
                ' it is saved or removed.
                Dim userQuals As New List(Of UserQualification)
                For Each QualItem As Object In Me.lvQualifications.Items
                    Dim Qual As UserQualification = DirectCast(QualItem.tag, UserQualification)
                    Qual.UserID = EmpID
                    If QualItem.checked Then
                        userQuals.Add(Qual)
                        If Qual.QualDescription.ToUpper = "FIREARMS INSTRUCTOR" Then
                            CurrentEmployee.FirearmsInstructor = True
                        End If
                    Else
                        ' Every unchecked item is passed to RemoveEmployeeQualification.
                        Globals.SysMgr.DBMgr.RemoveEmployeeQualification(Qual)
                    End If
                Next

                ' Written back so a new record carries its ID into SaveEmployeeQualifications.
                CurrentEmployee.DB_ID = EmpID
                If Globals.SysMgr.DBMgr.SaveEmployeeQualifications(CurrentEmployee, userQuals) Then


                    strQualDesc = ""
                    strQualIDs = ""
                    ' On success the in-memory list is replaced with exactly the checked
                    ' qualifications.
                    CurrentEmployee.Qualifications = New List(Of UserQualification)
                    strQualIDs = ""
                    strQualDesc = ""

                    For Each Qual As UserQualification In userQuals

                        CurrentEmployee.Qualifications.Add(Qual)
                        strQualIDs += Qual.QualID.ToString + ","
                        strQualDesc += Qual.QualDescription + ","

                    Next

                    newRecord = CurrentEmployee.TagString

                Else
                    MsgBox("Error saving qualifications for Asset.  Check Log for error")

                End If

                Me.ClearFields()

            Else

                MsgBox("Something went wrong while saving this Employee:  " + errMsg)
            End If
            Me.Close()

        Catch ex As Exception
            MsgBox("Error during save operation:  " + errMsg + vbCrLf + NapexCommon.Utilities.getFullErrorMessage(ex))


        End Try
    End Sub

    ''' <summary>
    ''' Pads TagData with spaces or cuts it to exactly 112 characters before UTF-8 encoding; a
    ''' 20-character string, for example, gets 92 spaces. Non-ASCII characters can make the byte
    ''' array longer than 112. For L400 it stops auto scanning and any running read, then sets the
    ''' ISO 15693 parameter from the ID prefix before writing. For S002 it passes the ID, a mode
    ''' value and the data to the controller.
    ''' </summary>
    Private Function WriteTag(ByVal TagData As String, ByVal BlockSize As Byte, ByVal TagID As UInt64) As Boolean
        Dim Result As Boolean = False
        Dim WriteDataArray As Byte()
        Dim DieChar As Char = CType(" ", Char)
        Dim encoding As New System.Text.UTF8Encoding
        Dim Reading As Boolean
        Dim iso15693 As UInt32 = 0
        ' BitConverter returns the ID bytes in the machine's byte order.
        Dim byteID() As Byte = BitConverter.GetBytes(TagID)
        Dim strTagID As String
        Dim cIsISO15693
        Dim lngTagLength As Integer = 0

        strTagID = TagID.ToString("X16")


        cIsISO15693 = False
        Reading = False
        lngTagLength = 0
        ' The prefix test runs on the zero-padded 16-digit hex, so leading zeros count as
        ' characters.
        If strTagID.StartsWith("E007") Then
            cIsISO15693 = True
        Else
            cIsISO15693 = False
        End If

        lngTagLength = TagData.Length
        If lngTagLength < 112 Then
            For i As Integer = lngTagLength To 111
                TagData = TagData & " "
            Next i
        Else
            TagData = TagData.Substring(0, 112)
        End If

        WriteDataArray = encoding.GetBytes(TagData)

        If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then

            ' If we have not turned off reading then do so
            mL400Ctrl.AutoScanning = False

            ' Reading is passed in and replaced by the returned value.
            Reading = mL400Ctrl.L400Comm.ReadIsReading(Reading)

            If Reading Then
                mL400Ctrl.L400Comm.ReadStop()
            End If

            If cIsISO15693 Then
                mL400Ctrl.L400Comm.TagSetParam(L400.TagType.iso15693Tag, L400.ParamType.iso15693tra_support, 1)
            Else
                mL400Ctrl.L400Comm.TagSetParam(L400.TagType.iso15693Tag, L400.ParamType.iso15693tra_support, 0) ' Turn off iso15693 scanning
            End If
            If Me.mL400Ctrl.WriteTag(WriteDataArray, byteID) Then

                Result = True
            Else
                Result = False
            End If
        Else ' We are using the S002 device
            ' The S002 mode value uses a different prefix test from cIsISO15693, and both are
            ' passed to the controller.
            If strTagID.StartsWith("E005") Then
                iso15693 = 3
            Else
                iso15693 = 0
            End If
            Result = Me.mS002Ctrl.WriteTag(TagID, iso15693, WriteDataArray, cIsISO15693)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Clears only the names, status and tag; ID, shift, serial, supervisor and qualifications keep
    ''' their values.
    ''' </summary>
    Private Sub ClearFields()

        txtFirstName.Text = ""
        txtLastName.Text = ""
        lblStatusMessage.Text = ""
        lblTagID.Text = ""

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Turns auto scanning on, which Load skips in edit mode.
    ''' </summary>
    Private Sub llStartReader_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        EnableRFIDReader()

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the checked state changes, so e.NewValue is tested. After loading,
    ''' checking an item opens the dates dialog on its tag object, and on OK the dialog's UserQual
    ''' replaces the tag. On cancel the item stays checked with its previous dates, and unchecking
    ''' opens nothing.
    ''' </summary>
    Private Sub lvQualifications_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lvQualifications.ItemCheck
        Try
            If Not Me.FormIsLoading Then
                If e.NewValue = CheckState.Checked Then
                    Dim QDef As UserQualification = DirectCast(Me.lvQualifications.Items(e.Index).Tag, UserQualification)
                    Dim frmQD As New frmEmployeeQualDates(QDef)
                    If frmQD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        Me.lvQualifications.Items.Item(e.Index).Tag = frmQD.UserQual
                        frmQD.Close()

                    End If
                End If
            End If

        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.MediumLevel, "Error in ItemCheck {0}", ex.Message)


        End Try
    End Sub


    Private Sub lvQualifications_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvQualifications.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Reads the badge for the last tag seen through the system manager and lists the name, ID,
    ''' serial and each qualification with its dates. A LastTagUint of 0 means no tag has been
    ''' scanned.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim result As String = ""
        Try
            If LastTagUint > 0 Then
                Dim EmpRec As EmployeeRecord = Globals.SysMgr.ReadEmployeeBadge(LastTagUint)
                If EmpRec IsNot Nothing Then
                    result = "Badge Read:" + vbCrLf + EmpRec.FirstName + " " + EmpRec.LastName + vbCrLf + _
                                           "Employee ID = " + EmpRec.EmployeeId + vbCrLf + _
                                           "HG Serial:  " + EmpRec.HandGunSerialNumber + vbCrLf

                    If EmpRec.Qualifications IsNot Nothing Then
                        For Each qlft As UserQualification In EmpRec.Qualifications
                            result += "    Qual: " + qlft.QualDescription + vbCrLf
                            ' & converts the date values to text for the message.
                            result += "    Obtained: " & qlft.DateQualified & vbCrLf
                            result += "    Expires: " & qlft.ExpirationDate & vbCrLf

                        Next

                    Else
                        result += "No Qualifications"
                    End If
                    MsgBox(result)
                Else

                    MsgBox("Data was not read from the tag")

                End If


            Else
                lblStatusMessage.Text = "No Tag read"

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub chkSuperVisor_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSuperVisor.CheckedChanged

    End Sub
End Class
