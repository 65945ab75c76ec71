Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.L400
Imports RenleTro.RFID.TagSys.S002
Imports NapexCommon
Imports System.Text
Public Class frmEditAsset
    ''' <summary>
    ''' Set on the first pass through FormClosing so the reader shutdown inside the guard runs only
    ''' once, even if the closing event is raised again.
    ''' </summary>
    Dim booIsClosing As Boolean
    '
    '   Member Properties
    '
    Private mL400Ctrl As L400Controller = Nothing
    ''' <summary>
    ''' StartUpSystem creates only one of these two controllers, chosen by
    ''' Globals.SysMgr.Reader_Type, and the other stays Nothing. Every method that touches them
    ''' therefore branches on Reader_Type before using either one.
    ''' </summary>
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Holds 0 or 1 and indexes mScanFlashColors. The flash timer flips it on each tick, and
    ''' FlashRFIDScanning resets it to 0.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors As Drawing.Color() = {Drawing.Color.LimeGreen, Drawing.Color.LightGreen}
    '
    Private CurrentAsset As AssetRecord
    ''' <summary>
    ''' Set only by the employee constructor. Nothing else in this form reads it.
    ''' </summary>
    Private CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' True only when the parameterless constructor is used. Load then starts scanning straight
    ''' away and titles the form "New Asset".
    ''' </summary>
    Private StartRF As Boolean
    ''' <summary>
    ''' Holds the X16 hex string of the last tag that HandleTagRead processed. A later read with the
    ''' same string is treated as a duplicate and is not processed again.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Numeric form of the last tag ID. HandleTagRead sets it, btnSave parses it from the tag
    ''' label, llStartReader resets it to 0, and btnTest reads with it.
    ''' </summary>
    Private LastTagUint As ULong
    Private EditOnly As Boolean
    ''' <summary>
    ''' Stays True until the end of Load, so cboAssetType_SelectedIndexChanged ignores the combo
    ''' changes made while the form is being filled.
    ''' </summary>
    Private FormIsLoading As Boolean = True
    '  Add stuff to capture inspection date changes
    Private InspectionDate1Changed As Boolean = False
    Private InspectionDate2Changed As Boolean = False
    Private InspectionDate3Changed As Boolean = False
    Private InspectionDate1Old As Date
    Private InspectionDate2Old As Date
    Private InspectionDate3Old As Date
    ''' <summary>
    ''' Captured at the end of Load. InserviceDateISValid writes it back into the picker when it
    ''' rejects a date.
    ''' </summary>
    Private InServiceDateOld As Date
    ''' <summary>
    ''' True while the in-service calendar drop-down is open. The DropDown and CloseUp handlers
    ''' maintain it.
    ''' </summary>
    Private InSrvOpen As Boolean = False
    ''' <summary>
    ''' Load reads this to enable or disable the editing controls, so it must be set before the form
    ''' is shown.
    ''' </summary>
    Private mIsAdmin As Boolean = False
    Private mSecUserId As Integer = 0

    ''' <summary>
    ''' Sets EditOnly and leaves StartRF False, so Load does not start scanning. CurrentAsset stays
    ''' Nothing, so no asset fields are filled in.
    ''' </summary>
    Public Sub New(ByVal EmpRec As EmployeeRecord)
        'This is the constructor to use if you want to edit a specific employee
        '
        InitializeComponent()
        CurrentEmployee = EmpRec
        EditOnly = True
    End Sub
    ''' <summary>
    ''' Load fills every field from this record and reloads its qualifications from the database by
    ''' AssetID. Save then updates this same object in place.
    ''' </summary>
    Public Sub New(ByVal AssRec As AssetRecord)
        'This is the constructor to use if you want to edit a specific Asset
        '
        InitializeComponent()
        CurrentAsset = AssRec
        EditOnly = True
    End Sub
    Public Sub New()
        '
        '   This is the constructor to use to edit an artitrary asset.
        '   The use will be prompted to start the RF reader, or can read a tag automatically
        '   The user has the option of selecting an asset or editing a new one.
        '
        InitializeComponent()
        StartRF = True
    End Sub
    ''' <summary>
    ''' Stored as InspectedById in each inspection log entry that CreateInsertInspectionLog creates.
    ''' </summary>
    Public Property SecUserId As Integer
        Get
            Return (mSecUserId)
        End Get
        Set(value As Integer)
            mSecUserId = value
        End Set
    End Property
    Public Property IsAdmin As Boolean
        Get
            Return (mIsAdmin)
        End Get
        Set(value As Boolean)
            mIsAdmin = value
        End Set
    End Property

    Private Sub frmEditAsset_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs only on the first call. It stops scanning and then shuts down the controller that
        ' StartUpSystem published in Globals.SysMgr.
        If booIsClosing = False Then
            '
            ' flag that we are closing down if we get called again
            booIsClosing = True

            ' stop RFID scanning
            DisableRFIDReader()

            ' clean up RFID drivers
            Select Case Globals.SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    Globals.SysMgr.L400Ctrl.Shutdown()
                Case SystemManager.ReaderType.S002
                    Globals.SysMgr.S002Ctrl.Shutdown()
            End Select
        End If
        ' These removals run on every call, outside the guard. VB treats RemoveHandler on a
        ' handler that is not attached as a no-op, so repeated calls do not fail.
        RemoveHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
        RemoveHandler Globals.SysMgr.TagData, AddressOf sysmgr_HandleReadTagData
        ' Detaches the StatusChange handler that StartUpSystem attached to whichever controller it
        ' created.
        If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
            RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
        Else
            RemoveHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
        End If

    End Sub

    Private Sub frmEditAsset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oQual As AssetQualification
        Dim oItem As ListViewItem
        '
        Try
            ' Must run first, because EnableRFIDReader just below uses the controller that
            ' StartUpSystem creates.
            StartUpSystem()    ' start up the Systems manager and RFID readers
            AddHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            AddHandler Globals.SysMgr.TagData, AddressOf sysmgr_HandleReadTagData
            ' In new-asset mode there is no CurrentAsset for CreateInsertInspectionLog to use, so
            ' the inspection buttons start disabled and all three dates default to now.
            If StartRF Then
                EnableRFIDReader()
                Me.Text = "New Asset"
                btnInspectionDte1.Enabled = False
                btnInspectionDte2.Enabled = False
                btnInspectionDte3.Enabled = False
                dtpInspectionDate1.Value = Now
                dtpInspectionDate2.Value = Now
                dtpInspectionDate3.Value = Now
            Else
                Me.Text = "Edit Asset"
                btnInspectionDte1.Enabled = True
                btnInspectionDte2.Enabled = True
                btnInspectionDte3.Enabled = True
            End If
            ' Both lists are filled before the asset is shown. Matching qualifications to list
            ' items below depends on each item's Tag already holding its QualID.
            Call LoadAssetTypes()
            Call LoadQualifications()
            If CurrentAsset IsNot Nothing Then
                txtSerialNumber.Text = CurrentAsset.SerialNumber
                cboAssetType.Text = CurrentAsset.Type
                lblTagID.Text = CurrentAsset.TagID
                dtpInspectionDate1.Value = CurrentAsset.InspectionDate1
                dtpInspectionDate2.Value = CurrentAsset.InspectionDate2
                dtpInspectionDate3.Value = CurrentAsset.InspectionDate3
                dtpInserviceDate.Value = CurrentAsset.InserviceDate
                txtMiscNotes.Text = CurrentAsset.Misc
                txtShift.Text = CurrentAsset.Shift
                ' Replaces whatever qualifications the passed record held with the ones currently
                ' stored in the database.
                CurrentAsset.Qualifications = Globals.SysMgr.DBMgr.GetAssetQualifications(CurrentAsset.AssetID)

                chkOOS.Checked = CurrentAsset.OOS
                If CurrentAsset.Qualifications IsNot Nothing Then
                    ' Compares each stored QualID with the Tag of every list item. With 3
                    ' qualifications and 10 items that is 30 comparisons, and each match checks
                    ' its item.
                    For Each oQual In CurrentAsset.Qualifications
                        For Each oItem In lvQualifications.Items
                            If oQual.QualID = oItem.Tag Then oItem.Checked = True
                        Next
                    Next
                End If
            End If

            ' Only direct children of the form are visited. Controls inside a panel or group box
            ' keep their designer Enabled state. Non-admins get these five control types disabled.
            For Each oControl As Control In Me.Controls
                If TypeOf oControl Is TextBox Then oControl.Enabled = mIsAdmin
                If TypeOf oControl Is Button Then oControl.Enabled = mIsAdmin
                If TypeOf oControl Is ListView Then oControl.Enabled = mIsAdmin
                If TypeOf oControl Is ComboBox Then oControl.Enabled = mIsAdmin
                If TypeOf oControl Is CheckBox Then oControl.Enabled = mIsAdmin
            Next oControl

            ' The loop above set these three buttons to mIsAdmin, so their state is reapplied from
            ' the mode. In edit mode they therefore end up enabled whatever mIsAdmin is.
            If Me.Text = "New Asset" Then
                btnInspectionDte1.Enabled = False
                btnInspectionDte2.Enabled = False
                btnInspectionDte3.Enabled = False
            Else
                btnInspectionDte1.Enabled = True
                btnInspectionDte2.Enabled = True
                btnInspectionDte3.Enabled = True
            End If
            ' Determine if Inservice date should be allowed to be changed by a user
            '     We are counting on the sql command to see if the Inservice_date is
            '     it's default
            If mIsAdmin And CurrentAsset IsNot Nothing Then
                ' A date before 1/2/1900 counts as the unset default. For example, 1/1/1900
                ' unlocks the in-service picker, while 3/15/2015 keeps it locked. Non-admins skip
                ' this block, so the picker stays disabled for them.
                If CurrentAsset.InserviceDate < #1/2/1900# Then
                    '
                    ' Change the value Enable to True
                    dtpInserviceDate.Enabled = True
                Else
                    '
                    ' Explicitly set to False
                    dtpInserviceDate.Enabled = False
                End If
            End If

            ' These three are re-enabled after the admin loop, so non-admins can still cancel,
            ' edit notes and press Save.
            Me.btnCancel.Enabled = True
            Me.btnSave.Enabled = True
            Me.txtMiscNotes.Enabled = True
            ' Set the InService Date var to compare later if changed on user
            InServiceDateOld = dtpInserviceDate.Value
            ' From here on, a change of asset type runs the combo handler's date logic.
            FormIsLoading = False
            If mIsAdmin = False Then
                ' Appended after the "New Asset" title check above, so that comparison still sees
                ' the plain title.
                Me.Text = Me.Text & " - View Only"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Maps the ReaderType setting to a reader, builds and starts the matching controller, and
    ''' hooks its status event. Any failure is shown in a message box and not rethrown, so Load
    ''' carries on even if no controller was created.
    ''' </summary>
    Private Sub StartUpSystem()
        Dim RFCfg As L400.RFConfiguration
        '
        Try
            ' Get Settings for reader to be used
            Dim sReaderType As String
            sReaderType = My.Settings.ReaderType
            ' Only the exact strings "S002" and "L400" are recognised. An empty or unknown setting
            ' falls back to S002.
            Select Case sReaderType
                Case "S002"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case "L400"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select

            Select Case Globals.SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    ' The antenna power setting goes through CUShort, so a value outside 0 to
                    ' 65535 throws an OverflowException, which the Catch below reports.
                    RFCfg = New RFConfiguration(L400.TagType.EPC_CLASS1_GEN1A, 1, 1, CUShort(My.Settings.CheckOutWindowAntennaPower))
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, RFCfg)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    '
                    '   Handle when the L400 driver's state changes
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange

                    '   Start the L400 driver
                    '
                    mL400Ctrl.Start()
                    ' Publishing the controller in Globals.SysMgr is what lets FormClosing shut it
                    ' down through Reader_Type.
                    Globals.SysMgr.L400Ctrl = mL400Ctrl

                Case SystemManager.ReaderType.S002
                    '
                    '   Configure the S002 RFID reader
                    '
                    If Not String.IsNullOrEmpty(My.Settings.S002ComPort) Then
                        ' Uses the configured COM port, or "Com3" when the setting is empty. Both
                        ' paths hook the same status handler.
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    End If

                    '
                    '   Start the S002 driver
                    '
                    mS002Ctrl.Start()
                    Globals.SysMgr.S002Ctrl = mS002Ctrl
                    ' Shows "On-Line" as soon as the driver is started, without waiting for a
                    ' status event.
                    UpdateS002State(S002Controller.ReaderTask.IDLE)

                ' The mapping above always assigns L400 or S002, so this branch is reached only if
                ' Reader_Type is changed elsewhere between the two Select blocks.
                Case Else
                    '
                    '   There must be a valid ReaderType else throw an Exception
                    '
                    Throw New System.Exception("Reader Type is unknown")
            End Select
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds one list item per qualification definition and stores its QualID in the item's Tag.
    ''' Load uses the Tag to check existing qualifications, and btnSave uses it to build the list to
    ''' save.
    ''' </summary>
    Private Sub LoadQualifications()
        Dim oAllQual As List(Of QualificationDefinition)
        Dim oItem As ListViewItem = Nothing
        Try
            oAllQual = Globals.SysMgr.DBMgr.GetAllQualificationDefinitions

            For Each oQual As QualificationDefinition In oAllQual
                oItem = New ListViewItem(oQual.Description)
                oItem.Tag = oQual.QualID
                lvQualifications.Items.Add(oItem)
            Next
        Catch ex As Exception
            ' Only logged. The list may be left partly filled and the form still opens.
            AppLogger.LogMsgUncond(LogLevel.WARNING_MSG, "Error Loading Qualifications in edit Asset screen:  {0}", Utilities.getFullErrorMessage(ex))
        End Try


    End Sub

    Private Sub LoadAssetTypes()
        '
        '   Load Asset Types
        '
        Try
            ' Clearing first keeps repeated calls from duplicating entries. Any exception from
            ' this loop is swallowed and the combo may be left partly filled.
            cboAssetType.Items.Clear()

            '   add all allowed item types to the items
            For Each sTypes As String In Globals.SysMgr.AssetTypes
                cboAssetType.Items.Add(sTypes)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns an L400 task state into the status strip's text and colours. Only AutoInventory keeps
    ''' the flash timer running.
    ''' </summary>
    Private Sub UpdateL400State(ByVal Status As L400Controller.ReaderTask)
        '
        '   Update visual elements to show the status of the L400 RFID reader
        '
        If Status <> L400Controller.ReaderTask.AutoInventory Then
            ' The flash timer must stop before the new BackColor is set, or its next tick would
            ' overwrite that colour.
            FlashRFIDScanning(False)
        End If
        '
        Select Case Status
            Case L400Controller.ReaderTask.AutoInventory
                tsslReaderStatus.Text = "(( Scanning ))"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.LimeGreen

            Case L400Controller.ReaderTask.Errored
                tsslReaderStatus.Text = "Error"
                tsslReaderStatus.ForeColor = System.Drawing.Color.White
                tsslReaderStatus.BackColor = System.Drawing.Color.Red

            Case L400Controller.ReaderTask.GetReaderStatus
                tsslReaderStatus.Text = "Getting Status"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.LimeGreen

            Case L400Controller.ReaderTask.IDLE
                tsslReaderStatus.Text = "On-Line"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.LimeGreen

            Case L400Controller.ReaderTask.INITIALIZING
                tsslReaderStatus.Text = "Initializing"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.Yellow

            Case L400Controller.ReaderTask.STOPPED
                tsslReaderStatus.Text = "Stopped"
                tsslReaderStatus.ForeColor = System.Drawing.Color.White
                tsslReaderStatus.BackColor = System.Drawing.Color.Red

            Case Else
                ' Shows the raw enum number for states that have no case, for example "? 7 ?".
                tsslReaderStatus.Text = "? " + CInt(Status).ToString + " ?"
                tsslReaderStatus.ForeColor = System.Drawing.Color.White
                tsslReaderStatus.BackColor = System.Drawing.Color.Red

        End Select
        ' Flashing starts after the LimeGreen background is set, and the timer then alternates it
        ' with LightGreen.
        If Status = L400Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(True)
        End If
    End Sub

    ''' <summary>
    ''' The controller may raise this event on a non-UI thread. BeginInvoke queues the same method
    ''' on the UI thread without waiting. There InvokeRequired is False and the strip is updated.
    ''' </summary>
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        '
        '
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
            Else
                UpdateL400State(Status)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERROR_MSG, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try

    End Sub

    ''' <summary>
    ''' Same status-strip mapping as UpdateL400State, applied to the S002 task states.
    ''' </summary>
    Private Sub UpdateS002State(ByVal Status As S002Controller.ReaderTask)
        If Status <> S002Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(False)
        End If
        Select Case Status
            Case S002Controller.ReaderTask.AutoInventory
                tsslReaderStatus.Text = "(( Scanning ))"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.LimeGreen

            Case S002Controller.ReaderTask.Errored
                tsslReaderStatus.Text = "Error"
                tsslReaderStatus.ForeColor = System.Drawing.Color.White
                tsslReaderStatus.BackColor = System.Drawing.Color.Red

            Case S002Controller.ReaderTask.GetReaderStatus
                tsslReaderStatus.Text = "Getting Status"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.LimeGreen

            Case S002Controller.ReaderTask.IDLE
                tsslReaderStatus.Text = "On-Line"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.LimeGreen

            Case S002Controller.ReaderTask.INITIALIZING
                tsslReaderStatus.Text = "Initializing"
                tsslReaderStatus.ForeColor = System.Drawing.Color.Black
                tsslReaderStatus.BackColor = System.Drawing.Color.Yellow

            Case S002Controller.ReaderTask.STOPPED
                tsslReaderStatus.Text = "Stopped"
                tsslReaderStatus.ForeColor = System.Drawing.Color.White
                tsslReaderStatus.BackColor = System.Drawing.Color.Red

            Case Else
                tsslReaderStatus.Text = "? " + CInt(Status).ToString + " ?"
                tsslReaderStatus.ForeColor = System.Drawing.Color.White
                tsslReaderStatus.BackColor = System.Drawing.Color.Red

        End Select
        If Status = S002Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(True)
        End If
    End Sub

    ''' <summary>
    ''' Marshals S002 status events onto the UI thread in the same way as mL400Ctrl_StatusChange.
    ''' </summary>
    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        '
        '
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
            Else
                UpdateS002State(Status)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERROR_MSG, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try

    End Sub
    ''' <summary>
    ''' Xor 1 flips the state between 0 and 1. From 0 the tick shows LightGreen (index 1), and the
    ''' next tick shows LimeGreen (index 0) again.
    ''' </summary>
    Private Sub tmrScanFlasher_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    ''' <summary>
    ''' When turned on, the timer ticks every 500 ms, so the colour changes twice a second starting
    ''' from index 0. When turned off, the strip goes back to index 0, LimeGreen.
    ''' </summary>
    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State = True Then
            mScanFlashState = 0
            tmrScanFlasher.Interval = 500
            tmrScanFlasher.Enabled = True
        Else
            tmrScanFlasher.Enabled = False
            tsslReaderStatus.BackColor = mScanFlashColors(0)
        End If
    End Sub
    ''' <summary>
    ''' Scanning is switched on only if it is off. DoEvents then lets queued UI messages, such as a
    ''' marshaled status change, run before the caller continues.
    ''' </summary>
    Private Sub EnableRFIDReader()
        '
        '   Turn on RFID scanning in the selected driver
        '
        If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
            If mL400Ctrl.AutoScanning = False Then
                mL400Ctrl.AutoScanning = True
                My.Application.DoEvents()
            End If
        Else
            If mS002Ctrl.AutoScanning = False Then
                mS002Ctrl.AutoScanning = True
                My.Application.DoEvents()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors EnableRFIDReader. It clears AutoScanning only when it is set, then pumps pending UI
    ''' messages.
    ''' </summary>
    Private Sub DisableRFIDReader()
        '
        '   Turn off RFID scanning in the selected driver
        '
        If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
            If mL400Ctrl.AutoScanning = True Then
                mL400Ctrl.AutoScanning = False
                My.Application.DoEvents()
            End If

        Else
            If mS002Ctrl.AutoScanning = True Then
                mS002Ctrl.AutoScanning = False
                My.Application.DoEvents()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Called for plain tag-read events, possibly from a reader thread. It re-posts itself to the
    ''' UI thread before handing the ID to HandleTagRead without user memory.
    ''' </summary>
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired = True Then
                Me.BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
            Else
                Call HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The variant for tag-data events. It carries the tag's user memory bytes through the same
    ''' UI-thread marshaling into HandleTagRead.
    ''' </summary>
    Private Sub sysmgr_HandleReadTagData(ByVal TagID As ULong, Optional ByVal UserMem As Byte() = Nothing)
        Try
            If Me.InvokeRequired = True Then
                Me.BeginInvoke(New SystemManager.TagReadDataDelegate(AddressOf sysmgr_HandleReadTagData), New Object() {TagID, UserMem})
            Else
                Call HandleTagRead(TagID, UserMem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a scanned tag into form state. Zero IDs are ignored and repeats of the last tag stop
    ''' scanning. A tag already in the database has its record shown, and an unknown tag clears the
    ''' form for a new entry. Scanning stops once a tag has been taken.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong, Optional ByVal UserMem As Byte() = Nothing)
        Dim TagIDStr As String = ""
        Dim TagData As String = ""
        Dim Asset As AssetRecord = Nothing
        Dim AssRec As AssetRecord = Nothing
        Dim UTF8 As UTF8Encoding = New UTF8Encoding()


        LastTagUint = TagID
        Try
            ' Formats the ID as 16 upper-case hex digits with leading zeros, for example 255
            ' becomes "00000000000000FF". This string is the key for the database lookups and is
            ' what the tag label shows.
            TagIDStr = TagID.ToString("X16")
                ' TagID is a ULong, so this test catches only 0. A zero read returns without
                ' touching the fields.
                If TagID < 1 Then
                LastTagID = 9
                    Exit Sub
                End If
                '
                '   See if it is the same tag ID as the last one that was read before
                '   doing any processing.  
                '
                If TagIDStr = LastTagID Then
                    ' A second read of the same tag is not processed again. It only stops
                    ' scanning, so the fields keep what the first read put there.
                    lblStatusMessage.Text = "Duplicate Tag"
                DisableRFIDReader()
                Exit Sub
                End If
            '
            '   Set the last Tag ID read to the one just read.  This is used to determine
            '   if the tag ID has changed or not.
            '
            LastTagID = TagIDStr
                ' The label is the source btnSave later parses back into LastTagUint with base 16.
                lblTagID.Text = TagIDStr
                lblStatusMessage.Text = "Found Tag"
            '
            '   If the tag exists and it has data then read the data, process the data into an asset record.
            '
                If Globals.SysMgr.DBMgr.AssetExists(TagIDStr) Then
                    ' The tag is already in the database, so its stored record is fetched to fill
                    ' the form.
                    Asset = Globals.SysMgr.DBMgr.GetAssetByTagID(TagIDStr)
                If UserMem IsNot Nothing Then
                    ' Tag user memory is decoded as UTF-8. Without user memory, TagData stays
                    ' empty.
                    TagData = UTF8.GetString(UserMem)
                End If
                ' AssRec is created with New here, so the check below finds it set. A tag already
                ' in the database therefore shows the in-use message and returns with scanning
                ' still on and Globals.SysMgr.CurrentAsset unchanged.
                AssRec = New AssetRecord(TagData, TagIDStr)

                    If Asset IsNot Nothing Then
                    ' Fills the form from the stored record. Shift, OOS and the qualification
                    ' checks are not updated here.
                    txtSerialNumber.Text = Asset.SerialNumber
                    cboAssetType.Text = Asset.Type
                    dtpInserviceDate.Value = Asset.InserviceDate
                    dtpInspectionDate1.Value = Asset.InspectionDate1
                    dtpInspectionDate2.Value = Asset.InspectionDate2
                    dtpInspectionDate3.Value = Asset.InspectionDate3
                    txtMiscNotes.Text = Asset.Misc
                    ' Determine if Inservice date should be allowed to be changed by a user
                    '     We are counting on the sql command to see if the Inservice_date is
                    '     it's default
                    If Asset.InserviceDate < #1/2/1900# Then
                        '
                        ' Change the value Enable to True
                        dtpInserviceDate.Enabled = True
                    Else
                        '
                        ' Explicitly set to False
                        dtpInserviceDate.Enabled = False
                    End If
                Else
                    ' The tag was reported as existing but no record came back, so the in-service
                    ' date is left open for entry.
                    dtpInserviceDate.Enabled = True

                End If
                Dim strReturnMsg As String = ""
                    '
                    '   Check to see if the asset has been checked in before by reading the Misc
                    '   Data on the tag. If Misc has an asset ID then bring all of the
                    '   information with it.
                    '
                    If AssRec IsNot Nothing Then
                        ' This path returns before DisableRFIDReader, so the reader keeps scanning
                        ' for another tag.
                        lblStatusMessage.Text = "This tag is already in use.  Please use a different tag"

                        Exit Sub

                    End If
            Else
                '
                '   Clear out all of the fields so that the user can effictively put in a
                '   asset record after reading the tag.
                '
                ClearFields()
                ' ClearFields blanks the tag label, so the new tag's ID is written back for Save
                ' to use.
                lblTagID.Text = TagIDStr

                End If
            '
            '   Turn off RFID auto scanning.  Start auto scanning will in cancel
            '   the initialization process, will clear fields and restart
            '   RFID auto scanning.
            '
            DisableRFIDReader()
            ' Starts a fresh record holding only the tag ID. btnSave replaces
            ' Globals.SysMgr.CurrentAsset anyway before it writes anything.
            Globals.SysMgr.CurrentAsset = New AssetRecord()
            Globals.SysMgr.CurrentAsset.TagID = TagIDStr


        Catch ex As Exception
            ' Errors here are only logged, so a failed lookup leaves the form as it was with no
            ' message shown.
            AppLogger.LogMsgUncond(LogLevel.ERROR_MSG, "Error in HandleTagRead {0}", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Validates the fields and copies them into Globals.SysMgr.CurrentAsset. It inserts the asset
    ''' when AssetID is 0 and updates it otherwise, then replaces its qualification set with the
    ''' checked items and closes the form. Any validation failure returns with the form still open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strReturnMsg As String = ""
        Dim TagDataStr As String = ""
        Dim StickWithTag As Boolean = False
        Dim AssetId As Integer
        Try
            '           
            '   Check to see if the asset is already associated witha a different record.
            '
            If CurrentAsset IsNot Nothing Then
                ' The tag label differs from the loaded record's tag, which happens after a
                ' rescan. The save is refused if another asset already owns the new tag.
                If CurrentAsset.TagID <> lblTagID.Text Then
                    If Globals.SysMgr.DBMgr.AssetExists(lblTagID.Text) Then
                        MsgBox("Can't save -  This tag already exists", MsgBoxStyle.OkOnly)
                        '
                        ' Don't write
                        '
                        Exit Sub
                    End If
                Else
                    ' On every path that gets this far, the shared record becomes CurrentAsset
                    ' itself, so the field values below are written into the object passed to the
                    ' constructor.
                    Globals.SysMgr.CurrentAsset = CurrentAsset
                End If
                Globals.SysMgr.CurrentAsset = CurrentAsset
            Else
                ' Without a loaded asset, a new record is built. Its AssetID decides below whether
                ' it is inserted or updated.
                Globals.SysMgr.CurrentAsset = New AssetRecord
            End If
            '
            '   Perform Data Field Validity Checks
            '
            If cboAssetType.Text = "" Then
                ' Checks run in order (type, in-service date, weapon number), and the first
                ' failure stops the save.
                MsgBox("You must enter an asset type to continue", MsgBoxStyle.OkOnly, "Asset Type Required")
                cboAssetType.Focus()
                Exit Sub
            End If
            ' InserviceDateISValid shows its own message and restores the old date before this
            ' extra notice appears.
            If InserviceDateISValid() = False Then
                MsgBox("Data NOT SAVED!!", MsgBoxStyle.OkOnly, "InService Date Error")
                Exit Sub
            End If
            ' txtShift holds the weapon number. IsNumeric also accepts decimals such as "2.7",
            ' which the steps below truncate.
            If IsNumeric(txtShift.Text) = False Then
                MsgBox("The Weapon Number must be numeric", MsgBoxStyle.Critical, "Weapon Nbr Error")
                txtShift.Focus()
                txtShift.SelectAll()
                Exit Sub
            End If
            Dim decWeaponNbr As Decimal
            Dim iWeaponNbr As Integer

            ' Example: "3.9" passes the check below and Fix truncates it to 3. "0.5" is below 1
            ' and is rejected.
            decWeaponNbr = CDec(txtShift.Text)
            If decWeaponNbr < 1 Then
                MsgBox("The Weapon Number must be greater than zero", MsgBoxStyle.Critical, "Weapon Nbr Error")
                Exit Sub
            Else
                iWeaponNbr = Fix(decWeaponNbr)
            End If
            '
            '   Tag Data validity checks are finished.
            '

            Globals.SysMgr.CurrentAsset.TagID = lblTagID.Text
            ' Parses the hex label back into a number. Label text that cannot be parsed as hex
            ' throws, and the Catch at the end reports it.
            LastTagUint = Convert.ToUInt64(Globals.SysMgr.CurrentAsset.TagID, 16)
            Globals.SysMgr.CurrentAsset.SerialNumber = txtSerialNumber.Text
            Globals.SysMgr.CurrentAsset.Type = cboAssetType.Text
            Globals.SysMgr.CurrentAsset.DateCheckedIn = Now
            Globals.SysMgr.CurrentAsset.InserviceDate = dtpInserviceDate.Value
            Globals.SysMgr.CurrentAsset.InspectionDate1 = dtpInspectionDate1.Value
            Globals.SysMgr.CurrentAsset.InspectionDate2 = dtpInspectionDate2.Value
            Globals.SysMgr.CurrentAsset.Misc = txtMiscNotes.Text
            Globals.SysMgr.CurrentAsset.InspectionDate3 = dtpInspectionDate3.Value
            ' The weapon number is stored as the string of its truncated integer, so "3.9" is
            ' saved as "3".
            Globals.SysMgr.CurrentAsset.Shift = iWeaponNbr.ToString
            Globals.SysMgr.CurrentAsset.OOS = chkOOS.Checked
            '
            If Globals.SysMgr.CurrentAsset Is Nothing Then
                MsgBox("There is nothing to save")
            End If
            '
            '   If there is not a serial number then
            '
            If Globals.SysMgr.CurrentAsset.SerialNumber = "" Then


            End If
            ' AssetID 0 means insert, and any other value means update. Only the insert reports
            ' details through strReturnMsg. After either succeeds, the in-service picker is
            ' locked.
            If Globals.SysMgr.CurrentAsset.AssetID = 0 Then
                If Globals.SysMgr.DBMgr.InsertAssRec(Globals.SysMgr.CurrentAsset, strReturnMsg) = False Then
                    MsgBox("Something went wrong while saving this asset:  " & strReturnMsg)
                    Exit Sub
                Else
                    dtpInserviceDate.Enabled = False
                End If
            Else
                If Globals.SysMgr.DBMgr.UpdateAsset(Globals.SysMgr.CurrentAsset) = False Then
                    MsgBox("Something went wrong while saving this asset:  " & strReturnMsg)
                    Exit Sub
                Else
                    dtpInserviceDate.Enabled = False
                End If
            End If
            '
            '   Save the asset qualifications
            '
            If Globals.SysMgr.CurrentAsset.AssetID > 0 Then
                AssetId = Globals.SysMgr.CurrentAsset.AssetID
            Else
                ' A new row's ID is not returned by the insert, so it is fetched with
                ' GetLastAssetIDAdded and stored on the record for the qualification save.
                AssetId = Globals.SysMgr.DBMgr.GetLastAssetIDAdded
                Globals.SysMgr.CurrentAsset.AssetID = AssetId
            End If

            Dim aNewQual As List(Of AssetQualification)
            aNewQual = New List(Of AssetQualification)

            ' Builds one AssetQualification per checked item from the QualID in its Tag. Unchecked
            ' items are not included in the set handed to SaveAssetQualifications.
            For Each oItem In lvQualifications.CheckedItems
                aNewQual.Add(New AssetQualification(AssetId, oItem.tag))
            Next

            If Globals.SysMgr.DBMgr.SaveAssetQualifications(AssetId, aNewQual) Then
                lblStatusMessage.Text = "Make sure tag is in reader field to write data"
                ' Captures the record's tag text. The form closes right after this, so nothing
                ' here writes it to the tag.
                TagDataStr = Globals.SysMgr.CurrentAsset.TagString
                If LastTagUint = 0 Then
                    LastTagUint = Convert.ToUInt64(CurrentAsset.TagID, 16)
                End If
            Else
                MsgBox("Error saving qualifications for Asset.  Check Log for error")
            End If
            ' Reached after a successful asset save whether or not the qualification save
            ' succeeded. A failed qualification save only shows the message above first.
            Me.Close()

        Catch ex As Exception
            MsgBox("Error during save operation:  " & strReturnMsg & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Prepares a fixed 112-character payload and writes it through the active controller. The tag
    ''' ID's hex prefix decides the footer flag and, for S002, the memory bank. Returns the
    ''' controller's success flag.
    ''' </summary>
    Private Function WriteTag(ByVal TagData As String, ByVal BlockSize As Byte, ByVal TagID As ULong) As Boolean
        Dim booRetVal As Boolean = False
        Dim TagDataBytes As Byte()
        Dim ExcessChar As Char = Chr(&H20)
        Dim convertingToBytes As New UTF8Encoding()
        Dim TagIDBytes As Byte() = Nothing

        ' BitConverter lays out the 8 ID bytes in the platform's byte order. The L400 write
        ' receives them in that order.
        TagIDBytes = BitConverter.GetBytes(TagID)
        Dim TagIDStr As String = TagID.ToString("X16")
        Dim blnless As Boolean = False
        Dim blnReset As Boolean = False
        Dim ibank As Integer = 0
        Dim AddDataFooter As Boolean = False
        ' The footer flag depends only on the first four hex digits of the zero-padded ID.
        If TagIDStr.StartsWith("E007") Then
            AddDataFooter = True
        Else
            AddDataFooter = False
        End If
            Dim TagDataLength As Integer = TagData.Length

            ' Pads with spaces or truncates to exactly 112 characters. For example, 100 characters
            ' get 12 spaces appended. Characters that encode to more than one UTF-8 byte make the
            ' byte array longer than 112.
            If TagDataLength < 112 Then
                For idx As Integer = TagDataLength To 111
                    TagData &= " "
                Next
            Else
                TagData = TagData.Substring(0, 112)
            End If
            TagDataBytes = convertingToBytes.GetBytes(TagData)

            If Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
                ' Any read that is still running is stopped before the write. The DoEvents calls
                ' let queued UI messages run between these reader commands.
                blnReset = mL400Ctrl.L400Comm.ReadIsReading(blnReset)
                If blnReset Then
                    mL400Ctrl.L400Comm.ReadStop()
                End If
                My.Application.DoEvents()
                My.Application.DoEvents()
                If AddDataFooter Then
                    ' The footer flag becomes the parameter value, 1 or 0, for the L400 tag
                    ' parameter call that precedes the write.
                    mL400Ctrl.L400Comm.TagSetParam(L400.TagType.EPC_CLASS1_GEN1A, L400.TagParameter.ISO18000_PRIVATE, 1)
                Else
                    mL400Ctrl.L400Comm.TagSetParam(L400.TagType.EPC_CLASS1_GEN1A, L400.TagParameter.ISO18000_PRIVATE, 0)
                End If
                My.Application.DoEvents()
                booRetVal = mL400Ctrl.WriteTag(TagDataBytes, TagIDBytes)
            Else
            ' Tag IDs whose hex starts with "E005" use bank 3, and all others use bank 0.
            If TagIDStr.Substring(0, 4) = "E005" Then
                ibank = 3
            Else
                ibank = 0
            End If
            booRetVal = mS002Ctrl.WriteTag(TagID, ibank, TagDataBytes, AddDataFooter)
            End If

            Return (booRetVal)


    End Function
    ''' <summary>
    ''' Blanks only the text fields and the tag label. Dates, weapon number, OOS and qualification
    ''' checks keep their values.
    ''' </summary>
    Private Sub ClearFields()
            txtSerialNumber.Text = ""
            cboAssetType.Text = ""
            lblStatusMessage.Text = ""
            lblTagID.text = ""
            txtMiscNotes.Text = ""

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub llStartReader_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        ' Resets the numeric ID only. LastTagID keeps its value, so re-reading the same tag still
        ' takes the duplicate path.
        LastTagUint = 0
        EnableRFIDReader()
    End Sub

    Private Sub cboAssetType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssetType.SelectedIndexChanged
        Dim oAsset As AssetType = Nothing
        Try
            If FormIsLoading = False Then
                ' Any type containing "RADIO" in any letter case, such as "Portable Radio",
                ' disables all three inspection date pickers. Nothing in this handler enables them
                ' again.
                If cboAssetType.Text.ToUpper.Contains("RADIO") Then

                    dtpInspectionDate1.Enabled = False
                    dtpInspectionDate3.Enabled = False
                    dtpInspectionDate2.Enabled = False
                Else

                    ' For other types the asset type definition is looked up by name. When it is
                    ' found, its UseDates flag is tested, but no control is changed.
                    oAsset = Globals.SysMgr.DBMgr.GetAssetByName(cboAssetType.Text)
                    If oAsset IsNot Nothing Then
                        If oAsset.UseDates Then
                        End If

                    End If


                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Dim StartUserMem As String = ""
        If StartUserMem = Globals.SysMgr.ReadTagData(LastTagUint) Then
            If StartUserMem <> "" Then
            End If

        Else
            Application.DoEvents()

        End If
    End Sub

    ''' <summary>
    ''' Keeps the old date, stamps the monthly date with now and writes a MONTHLY log entry. The
    ''' button is disabled only if that insert succeeds, so a failed log can be retried. The new
    ''' date reaches the asset record only on Save.
    ''' </summary>
    Private Sub btnInspectionDte1_Click(sender As System.Object, e As System.EventArgs) Handles btnInspectionDte1.Click
        Try
            InspectionDate1Old = dtpInspectionDate1.Value
            dtpInspectionDate1.Value = Now
            InspectionDate1Changed = True
            If CreateInsertInspectionLog("MONTHLY") Then btnInspectionDte1.Enabled = False
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR_MSG, "Error in form Edit Assets btnInspectionDte1_Click {0}", ex.Message)
            MsgBox("An Error occured while setting the Monthly Inspection Date.", MsgBoxStyle.Exclamation, Me.Text & " - Error")

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the monthly button, applied to the quarterly date and a QUARTERLY log
    ''' entry.
    ''' </summary>
    Private Sub btnInspectionDte2_Click(sender As System.Object, e As System.EventArgs) Handles btnInspectionDte2.Click
        Try
            InspectionDate2Old = dtpInspectionDate2.Value
            dtpInspectionDate2.Value = Now
            InspectionDate2Changed = True
            If CreateInsertInspectionLog("QUARTERLY") Then btnInspectionDte2.Enabled = False
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR_MSG, "Error in in form Edit Assets btnInspectionDte2_Click {0}", ex.Message)
            MsgBox("An Error occured while setting the Quarterly Inspection Date.", MsgBoxStyle.Exclamation, Me.Text & " - Error")

        End Try
    End Sub

    ''' <summary>
    ''' A semi-annual inspection also counts as a quarterly one. Both dates get the same timestamp,
    ''' and a QUARTERLY entry is logged before the SEMIANNUAL one. Each button is disabled only if
    ''' its own insert succeeds.
    ''' </summary>
    Private Sub btnInspectionDte3_Click(sender As System.Object, e As System.EventArgs) Handles btnInspectionDte3.Click
        Try
            InspectionDate2Old = dtpInspectionDate2.Value
            InspectionDate3Old = dtpInspectionDate3.Value
            dtpInspectionDate3.Value = Now
            dtpInspectionDate2.Value = dtpInspectionDate3.Value
            InspectionDate2Changed = True
            InspectionDate3Changed = True
            If CreateInsertInspectionLog("QUARTERLY") Then btnInspectionDte2.Enabled = False
            If CreateInsertInspectionLog("SEMIANNUAL") Then btnInspectionDte3.Enabled = False
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR_MSG, "Error in in form Edit Assets btnInspectionDte3_Click {0}", ex.Message)
            MsgBox("An Error occured while setting the Semi-Annual Inspection Date.", MsgBoxStyle.Exclamation, Me.Text & " - Error")

        End Try

    End Sub

    ''' <summary>
    ''' Builds a log entry from CurrentAsset's serial number and tag ID and the picker matching the
    ''' type. It returns the database insert result. If CurrentAsset is Nothing, as in new-asset
    ''' mode, the exception is caught, a message is shown and False is returned.
    ''' </summary>
    Public Function CreateInsertInspectionLog(pInspectionType As String) As Boolean
        CreateInsertInspectionLog = False
        Try
            Dim oAILog As New AssetInspectionLog
            With oAILog
                .SerialNumber = CurrentAsset.SerialNumber
                .TagID = CurrentAsset.TagID
                .InspectionType = pInspectionType
                ' Any type other than QUARTERLY or SEMIANNUAL, including "MONTHLY", takes its date
                ' from the first picker.
                Select Case pInspectionType
                    Case "QUARTERLY"
                        .InspectionDate = dtpInspectionDate2.Value
                    Case "SEMIANNUAL"
                        .InspectionDate = dtpInspectionDate3.Value
                    Case Else
                        .InspectionDate = dtpInspectionDate1.Value
                End Select
                .InspectedById = mSecUserId
                .TimeStamp = Now
            End With

            CreateInsertInspectionLog = Globals.SysMgr.DBMgr.InsertAssetInspectionLog(oAILog)

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR_MSG, "CreateInsertInspectionLog {0}", ex.Message)
            MsgBox("An Error occured while creating the Asset Inspection Log Entry.", MsgBoxStyle.Exclamation, Me.Text & " - Error")

        End Try

    End Function

    ''' <summary>
    ''' Validates as soon as the calendar closes, so a bad pick is reverted at once rather than when
    ''' focus leaves the picker.
    ''' </summary>
    Private Sub dtpInserviceDate_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpInserviceDate.CloseUp
        Me.InSrvOpen = False
        InserviceDateISValid()
    End Sub
    Private Sub dtpInserviceDate_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpInserviceDate.DropDown
        Me.InSrvOpen = True
    End Sub
    ''' <summary>
    ''' Setting e.Cancel keeps focus on the picker while the date is invalid. InserviceDateISValid
    ''' has already put the old value back.
    ''' </summary>
    Private Sub dtpInserviceDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpInserviceDate.Validating
        '
        '   Check if Inservice Date is valid.
        '
        '   When Cancel is True the focus is not allowed to leave the current control.
        '

        If InserviceDateISValid() = False Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Rejects dates strictly between 1/1/1900 and 1/1/1990 and dates more than 30 days after now.
    ''' Exactly 1/1/1900, the default, passes. For example, 6/1/1985 fails, 6/1/1995 passes, and a
    ''' date 45 days ahead fails. A failure shows a message, restores InServiceDateOld and returns
    ''' False.
    ''' </summary>
    Private Function InserviceDateISValid() As Boolean
        InserviceDateISValid = True

        Try
            If dtpInserviceDate.Value > #1/1/1900# And dtpInserviceDate.Value < #1/1/1990# Then
                InserviceDateISValid = False
                MsgBox("The Inservice Date is to old.", MsgBoxStyle.OkOnly, "Inservice Date Error")
                dtpInserviceDate.Focus()
                ' Restoring InServiceDateOld here means the second check below tests the restored
                ' value, not the rejected one.
                dtpInserviceDate.Value = InServiceDateOld
            End If
            If dtpInserviceDate.Value > Now.AddDays(30) Then
                InserviceDateISValid = False
                MsgBox("The Inservice Date can't be more than 30 days from today", MsgBoxStyle.OkOnly, "Inservice Date Error")
                dtpInserviceDate.Focus()
                dtpInserviceDate.Value = InServiceDateOld
            End If

        Catch ex As Exception
            ' Any exception counts as an invalid date, so Save stops and Validating keeps focus on
            ' the picker.
            InserviceDateISValid = False
            AppLogger.LogMsgUncond(LogLevel.ERROR_MSG, "EditInserviveDate {0}", ex.Message)
            MsgBox("An Error occured in EditInserviveDate.", MsgBoxStyle.Exclamation, Me.Text & " - Error")

        End Try

    End Function


End Class
