' Runs an RFID check-in / check-out screen. The operator picks a direction, scans an employee
' badge, scans asset tags into a list, and then saves the list back to the database. StartUpSystem
' builds either an L400 or an S002 controller from settings and hands it to the shared SysMgr,
' whose TagRead and TagData events feed HandleTagRead on the UI thread. HandleTagRead is a state
' machine on CurrentState (badge, asset scanning, supervisor confirmation), and InOrOutState
' remembers which direction the session began in. The reader is paused while each tag is handled
' and restarted afterwards, and RFIDReaderState tracks that pause so reads arriving meanwhile are
' dropped.
Imports OpenNETCF.Desktop.Communication
Imports NapexCommon
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Logger.AppLogger
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Linq
Imports System.Data.SqlServerCe
Imports System.Drawing
Imports RenleTro.RFID.TagSys.L400

Public Class frmCheckInOut

    ''' <summary>
    ''' The controller of whichever reader type is configured; StartUpSystem sets only one of these
    ''' two, and the same instance is also stored on SysMgr, which StartReader and PauseReader use.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors, toggled between 0 and 1 by the flash timer.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As Color = {Color.LimeGreen, Color.LightGreen}

    Private Sub frmCheckInOut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If WORKING_DISCONNECTED Then
                Me.Text = "Check In / Out - Diconnected"
            Else
                Me.Text = "Check In / Out"
            End If
            lblMessage.Text = "Select 'Check In' or 'Check Out' to get started"

            ' The screen opens waiting for a badge, but the reader is not started here, so no tag
            ' is handled until Check In or Check Out calls StartReader.
            CurrentState = AppState.EmployeeBadge
            Call StartUpSystem()

            ' Subscribed after the controller exists and removed again in FormClosing, so tag
            ' events only reach this form while it is open.
            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            AddHandler SysMgr.TagData, AddressOf sysmgr_HandleTagData

            SysMgr.DBMgr.InsertActionLog("", "", "Loaded CheckIn/CheckOut Screen")

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))

        End Try
    End Sub

    Private Sub StartUpSystem()
        Try

            ' Any setting other than "L400", including an empty one, falls back to the S002
            ' reader.
            Select Case My.Settings.ReaderType
                Case "S002"
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case "L400"
                    SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select

            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400

                    ' Two mux patterns, one per antenna channel, each restricted to ISO 15693
                    ' tags.
                    Dim aMux(1) As RFID.TagSys.L400.MuxPattern
                    For i As Integer = 0 To 1
                        aMux(i) = New RFID.TagSys.L400.MuxPattern
                        aMux(i).RFTagType = RFID.TagSys.L400.TagType.All_ISO15693_Tag_Types
                        ' 1 << i gives masks 1 and 2, so pattern 0 emits and receives on channel 0
                        ' at the inventory power, and pattern 1 on channel 1 at the check-out
                        ' window power.
                        aMux(i).EmitChannelMask = 1 << i
                        aMux(i).RcvChannelMask = 1 << i
                        aMux(i).PhaseShiftMask = 0
                        If i = 1 Then
                            aMux(i).OutPutPower_mW = My.Settings.CheckOutWindowAntennaPower
                        Else
                            aMux(i).OutPutPower_mW = My.Settings.InventoryAntennaPower
                        End If
                        aMux(i).MaxTime_ms = 200
                        aMux(i).MaxRounds = 5

                    Next

                    ' The controller is started before being published to SysMgr, so StartReader
                    ' and PauseReader must not be called until this method has finished.
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, aMux)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl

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
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' Shows "On-Line" straight away, because the S002 path sets no initial status
                    ' here otherwise.
                    UpdateS002State(S002Controller.ReaderTask.Idle)

                Case Else
                    Throw New Exception("Reader Type is unknown")
            End Select
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Guards FormClosing against re-entry, since the Me.Close call inside that handler raises
    ''' FormClosing again.
    ''' </summary>
    Dim booIsClosing As Boolean = False
    Private Sub frmCheckInOut_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' Teardown order: stop scanning, turn the RF field off, detach the tag handlers, then
            ' detach and shut down the controller, so no tag or status event reaches a half-closed
            ' form.
            If booIsClosing = False Then
                booIsClosing = True
                PauseReader()
                If SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
                    mL400Ctrl.L400Comm.TurnRFOff()

                Else
                    mS002Ctrl.S002Comm.TurnRFOff()

                End If

                RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
                RemoveHandler SysMgr.TagData, AddressOf sysmgr_HandleTagData

                Select Case SysMgr.Reader_Type
                    Case SystemManager.ReaderType.L400
                        RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                        If mL400Ctrl IsNot Nothing Then
                            mL400Ctrl.Shutdown()
                            mL400Ctrl = Nothing
                        End If

                    Case SystemManager.ReaderType.S002
                        RemoveHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                        If mS002Ctrl IsNot Nothing Then
                            mS002Ctrl.Shutdown()
                            mS002Ctrl = Nothing
                        End If
                End Select
                Me.Close()

            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Tag events can arrive on a non-UI thread; BeginInvoke queues the same method onto the UI
    ''' thread without blocking the caller, and the second pass takes the Else branch.
    ''' </summary>
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same marshalling as sysmgr_HandleTagRead for events that also carry user memory bytes; both
    ''' paths end in HandleTagRead.
    ''' </summary>
    Private Sub sysmgr_HandleTagData(ByVal TagID As ULong, Optional ByVal UserMem() As Byte = Nothing)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New SystemManager.TagReadDataDelegate(AddressOf sysmgr_HandleTagData), New Object() {TagID, UserMem})
            Else
                HandleTagRead(TagID, UserMem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Enum of workflow steps: EmployeeBadge waits for a badge, CheckIn and CheckOut accept asset
    ''' tags, and ConfirmBadge waits for a supervisor during Save.
    ''' </summary>
    Private CurrentEmployee As EmployeeRecord
    Private Enum AppState
        EmployeeBadge
        CheckIn
        CheckOut
        ConfirmBadge
    End Enum
    ''' <summary>
    ''' CurrentState is the step in progress; InOrOutState keeps the chosen direction so the badge
    ''' and confirmation steps know which asset step to return to.
    ''' </summary>
    Private CurrentState As AppState
    Private InOrOutState As AppState

    ''' <summary>
    ''' Location stamped on each asset at the moment it is scanned during check-out; changing it
    ''' later does not alter assets already in the list.
    ''' </summary>
    Private CheckedOutLocation As String = ""

    ''' <summary>
    ''' Set by the ConfirmBadge branch of HandleTagRead and polled by the wait loop in
    ''' btnSave_Click.
    ''' </summary>
    Private BadgeRead As Boolean = False
    ''' <summary>
    ''' Last tag processed, used to ignore the same tag read again in a row; Cancel and Save reset
    ''' it to 0.
    ''' </summary>
    Private LastTagID As ULong

    ''' <summary>
    ''' Handles one tag on the UI thread: it pauses scanning, acts on CurrentState, and normally
    ''' restarts the reader, except after a supervisor confirmation, where scanning stays paused for
    ''' Save to continue.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong, Optional ByVal UserMem() As Byte = Nothing)
        ' Tag IDs are looked up as 16 upper-case hex digits, e.g. TagID 255 becomes
        ' "00000000000000FF".
        Dim strTagID As String = TagID.ToString("X16")
        Try
            ' Scanning is paused while a tag is processed, and a read that arrives then (queued, or
            ' inside a message box the handling opened) is dropped.
            If Me.RFIDReaderState <> ReaderState.AutoScan Then Return

            ' Only consecutive repeats are dropped: reads A, A, B, A process A, skip the second A,
            ' process B, then process A again, which the list check below then discards if A is
            ' already listed.
            If Me.LastTagID = TagID Then
                Return
            Else
                Me.LastTagID = TagID
            End If
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)

            ' Sets RFIDReaderState to Idle, so the Idle checks below restart scanning once this
            ' tag is handled.
            PauseReader()

            Select Case CurrentState
                Case AppState.EmployeeBadge
                    ' The employee found here becomes the session's employee for qualification
                    ' checks and for the Save step.
                    SysMgr.CurrentEmployee = SysMgr.DBMgr.GetEmployeeByTagID(strTagID)
                    If Not SysMgr.CurrentEmployee Is Nothing Then
                        ' The location button is disabled once the badge is accepted, so a
                        ' check-out location must be chosen before the badge is scanned.
                        btnCkOutLoc.Enabled = False
                        lblName.Text = SysMgr.CurrentEmployee.FullName
                        SysMgr.CurrentEmployee.Qualifications = SysMgr.DBMgr.GetAllEmployeeQualifications(SysMgr.CurrentEmployee.DB_ID)
                        lblTagID.Text = strTagID
                        ' Moves from badge scanning to asset scanning in the chosen direction.
                        CurrentState = InOrOutState
                        lblMessage.BackColor = Color.Cyan
                        lblMessage.Text = "Scan Asset Items"
                        lvAssets.Enabled = True
                        SysMgr.DBMgr.InsertActionLog(SysMgr.CurrentEmployee.ToString, "", "Employee Badge Scanned to check in/out")
                    Else
                        lblMessage.Text = "Unknown Tag"
                    End If

                    If Me.RFIDReaderState = ReaderState.Idle Then
                        Call StartReader()
                    End If

                ' Reached only while btnSave_Click is waiting; a supervisor badge sets BadgeRead
                ' to end that wait, and any other badge restarts the reader to wait for another.
                Case AppState.ConfirmBadge
                    Dim emp As EmployeeRecord = Nothing
                    AuthorizedBy = Nothing
                    emp = SysMgr.DBMgr.GetEmployeeByTagID(strTagID)
                    If Not emp Is Nothing Then
                        If emp.Supervisor = True Then
                            AuthorizedBy = emp
                            MsgBox(emp.FullName & " - " & emp.EmployeeId & " Verifies that this user has checked items in or out")
                            BadgeRead = True
                            CurrentState = InOrOutState
                            SysMgr.DBMgr.InsertActionLog(emp.FullName & " - " & emp.EmployeeId, "", " Verifies that this user has checked items in or out")
                            AppLogger.LogMsgUncond(LogLevel.Logi, SysMgr.CurrentEmployee.FullName & "Verifies that this user has checked items in or out")
                            ' Leaves the reader paused; btnSave_Click continues with the writes
                            ' once its wait loop sees BadgeRead.
                            Exit Sub
                        Else
                            lblMessage.Text = "Must be a supervisor to authorize this transaction"
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                        End If
                    Else
                        lblMessage.Text = "Employee not found for tag ID " & strTagID
                    End If
                    If Me.RFIDReaderState = ReaderState.Idle Then
                        Call StartReader()
                    End If


                ' Asset step: look the tag up, stamp the location, skip items already listed, then
                ' apply the direction-specific checks before adding the item.
                Case AppState.CheckIn, AppState.CheckOut
                    SysMgr.CurrentAsset = SysMgr.DBMgr.GetAssetByTagID(strTagID)
                    If Not SysMgr.CurrentAsset Is Nothing Then
                        lblMessage.BackColor = Color.LemonChiffon
                        If CurrentState = AppState.CheckOut Then

                            ' Check-out stamps the location current at scan time; check-in clears
                            ' it.
                            SysMgr.CurrentAsset.CheckedOutLocation = CheckedOutLocation

                        Else
                            SysMgr.CurrentAsset.CheckedOutLocation = ""
                        End If
                        Dim itmTemp As ListViewItem = CreateListViewItemFromAssetRecord(SysMgr.CurrentAsset)

                        'Check to see if it is already in the list and if so disregard
                        For Each itm As ListViewItem In lvAssets.Items
                            ' The list's first column holds the asset record's TagID, so this
                            ' match only works if that is stored in the same 16-digit hex form as
                            ' strTagID.
                            If itm.Text = strTagID Then
                                If RFIDReaderState = ReaderState.Idle Then Call StartReader()
                                Exit Sub
                            End If
                        Next

                        Select Case InOrOutState
                            Case AppState.CheckIn
                                ' Disposition "I" is what Save writes on check-in, so a yellow row
                                ' marks an item already recorded as checked in; it is still added.
                                If SysMgr.CurrentAsset.Disposition = "I" Then
                                    itmTemp.BackColor = Color.Yellow
                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                                End If
                                lvAssets.Items.Add(itmTemp)

                                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                LogMsgUncond(LogLevel.Logi, "Check In - " & CStr(SysMgr.CurrentAsset.AssetID))
                                SysMgr.DBMgr.InsertActionLog(SysMgr.CurrentEmployee.ToString, SysMgr.CurrentAsset.Type & " - " & CStr(SysMgr.CurrentAsset.AssetID), "Item Checked IN")

                            ' Check-out only adds the item if the database reports the employee is
                            ' qualified; strError carries the reason on refusal or a warning on
                            ' success.
                            Case AppState.CheckOut
                                Dim strError As String = ""
                                'Check if the EMployee is qualified to check out this item
                                If SysMgr.DBMgr.EmployeeQualifiedForAsset(SysMgr.CurrentEmployee, SysMgr.CurrentAsset, strError) Then
                                    'OK to check out this this item
                                    If SysMgr.CurrentAsset.Disposition = "O" Then
                                        ' A red row marks an item already recorded as checked out
                                        ' ("O"); it is still added.
                                        itmTemp.BackColor = Color.Red
                                        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                                    End If
                                    lvAssets.Items.Add(itmTemp)
                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                    If strError <> "" Then MsgBox(strError)
                                    SysMgr.DBMgr.InsertActionLog(SysMgr.CurrentEmployee.ToString, SysMgr.CurrentAsset.Type & " - " & CStr(SysMgr.CurrentAsset.AssetID), "Item Checked OUT")
                                    LogMsgUncond(LogLevel.Logi, "Check Out - " & CStr(SysMgr.CurrentAsset.AssetID) & " By " & SysMgr.CurrentEmployee.FullName)
                                Else
                                    ' Scanning is stopped before the modal refusal message so no
                                    ' reads pile up behind it; the reader is restarted after it is
                                    ' dismissed.
                                    SysMgr.DisableRFIDReader()
                                    MsgBox(SysMgr.CurrentEmployee.FullName & " is not qualified to check out this " & SysMgr.CurrentAsset.Type & vbCrLf & strError)
                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                                    If RFIDReaderState = ReaderState.Idle Then
                                        Call StartReader()
                                    End If
                                End If
                        End Select
                    Else
                        lblMessage.Text = "Unknown Tag"
                        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
                    End If
                    ' Restarts scanning after an unknown tag or a processed asset; after an
                    ' earlier restart the state is AutoScan, so the reader is not started twice.
                    If RFIDReaderState = ReaderState.Idle Then
                        Call StartReader()
                    End If
            End Select
        Catch ex As Exception
            ' Errors are only logged here, because a message box on each failed read would block
            ' the scan loop.
            LogMsgUncond(LogLevel.Err, "Error in HandleTagRead:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds a row whose columns are tag ID, serial number, shift, type and disposition, with an
    ''' icon chosen by asset type and the record kept in Tag for Save.
    ''' </summary>
    Private Function CreateListViewItemFromAssetRecord(ByVal AssRec As AssetRecord) As ListViewItem
        Dim itm As ListViewItem = Nothing
        Try
            Try
                'Sub Items need to be assigned in order of column index for correct display.
                itm = New ListViewItem(New String() {AssRec.TagID, AssRec.SerialNumber, AssRec.Shift, AssRec.Type, AssRec.Disposition})

                ' Trim and ToUpper make the match ignore case and padding, so " rifle " selects
                ' image 6; unlisted types keep the default image index.
                Select Case AssRec.Type.Trim.ToUpper
                    Case "RIFLE", "M16", "M16 RIFLE"
                        itm.ImageIndex = 6
                    Case "HANDGUN"
                        itm.ImageIndex = 5

                    Case "RADIO"
                        itm.ImageIndex = 7

                End Select
                ' btnSave_Click reads the AssetRecord back from Tag and updates it.
                itm.Tag = AssRec
                ' Default green; HandleTagRead overrides this to yellow or red for items already
                ' in that disposition.
                itm.BackColor = Color.PaleGreen
                Return itm

            Catch ex As Exception
                LogMsgUncond(LogLevel.Err, "Error Creating ListViewItem:  {0}", ex.Message)
            End Try
        Finally
            ' Assigning the result in Finally means the caller gets Nothing whenever building the
            ' row threw.
            CreateListViewItemFromAssetRecord = itm
        End Try

    End Function

    ''' <summary>
    ''' Maps an S002 task state to the status strip text and colours, with the scan flasher running
    ''' only while auto-inventory is active.
    ''' </summary>
    Private Sub UpdateS002State(ByVal Status As S002Controller.ReaderTask)
        Try
            If Status <> S002Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(False)
            Select Case Status
                Case S002Controller.ReaderTask.AutoInventory
                    tsslReaderStatus.Text = "(( Scanning ))"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.LimeGreen

                Case S002Controller.ReaderTask.Errored
                    tsslReaderStatus.Text = "Error"
                    tsslReaderStatus.ForeColor = Color.White
                    tsslReaderStatus.BackColor = Color.Red
                    ' An error restarts the controller at once by shutting it down and starting it
                    ' again.
                    mS002Ctrl.Shutdown()
                    mS002Ctrl.Start()

                Case S002Controller.ReaderTask.GetReaderStatus
                    tsslReaderStatus.Text = "Getting Status"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.LimeGreen

                Case S002Controller.ReaderTask.Idle
                    tsslReaderStatus.Text = "On-Line"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.LimeGreen

                Case S002Controller.ReaderTask.Initializing
                    tsslReaderStatus.Text = "Initializing"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.Yellow

                Case S002Controller.ReaderTask.Stopped
                    tsslReaderStatus.Text = "Stopped"
                    tsslReaderStatus.ForeColor = Color.White
                    tsslReaderStatus.BackColor = Color.Red

                Case Else
                    ' Any other task value is shown by its number, e.g. "? 9 ?".
                    tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                    tsslReaderStatus.ForeColor = Color.White
                    tsslReaderStatus.BackColor = Color.Red
            End Select
            If Status = S002Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as UpdateS002State for the L400 controller's task states, restarting that
    ''' controller on error.
    ''' </summary>
    Private Sub UpdateL400State(ByVal Status As L400Controller.ReaderTask)
        Try
            If Status <> L400Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(False)
            Select Case Status
                Case L400Controller.ReaderTask.AutoInventory
                    tsslReaderStatus.Text = "(( Scanning ))"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.LimeGreen

                Case L400Controller.ReaderTask.Errored
                    tsslReaderStatus.Text = "Error"
                    tsslReaderStatus.ForeColor = Color.White
                    tsslReaderStatus.BackColor = Color.Red
                    mL400Ctrl.Shutdown()
                    mL400Ctrl.Start()

                Case L400Controller.ReaderTask.GetReaderStatus
                    tsslReaderStatus.Text = "Getting Status"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.LimeGreen

                Case L400Controller.ReaderTask.Idle
                    tsslReaderStatus.Text = "On-Line"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.LimeGreen


                Case L400Controller.ReaderTask.Initializing
                    tsslReaderStatus.Text = "Initializing"
                    tsslReaderStatus.ForeColor = Color.Black
                    tsslReaderStatus.BackColor = Color.Yellow

                Case L400Controller.ReaderTask.Stopped
                    tsslReaderStatus.Text = "Stopped"
                    tsslReaderStatus.ForeColor = Color.White
                    tsslReaderStatus.BackColor = Color.Red

                Case Else
                    tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                    tsslReaderStatus.ForeColor = Color.White
                    tsslReaderStatus.BackColor = Color.Red
            End Select
            If Status = L400Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Status events may come from a controller thread; BeginInvoke re-runs this method on the UI
    ''' thread before the strip is touched.
    ''' </summary>
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
            Else
                UpdateL400State(Status)
            End If

        Catch ex As Exception
            LogMsg(LogLevel.Fatal, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try

    End Sub

    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
            Else
                UpdateS002State(Status)
            End If

        Catch ex As Exception
            LogMsg(LogLevel.Fatal, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try

    End Sub

    ''' <summary>
    ''' Xor 1 flips the index 0, 1, 0, 1 on each tick, alternating the two greens.
    ''' </summary>
    Private Sub tmrScanFlasher_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    ''' <summary>
    ''' Starting resets the phase and ticks every 500 ms; stopping disables the timer and leaves the
    ''' strip on the first colour, LimeGreen.
    ''' </summary>
    Private Sub FlashRFIDScanning(ByVal State As Boolean)

        If State Then
            mScanFlashState = 0
            tmrScanFlasher.Interval = 500
            tmrScanFlasher.Enabled = True
        Else
            tmrScanFlasher.Enabled = False
            tsslReaderStatus.BackColor = mScanFlashColors(0)
        End If

    End Sub
#Region "RFID Reader Control"

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            SysMgr.DisableRFIDReader()

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Local view of the reader; only Idle and AutoScan are assigned in this form, and
    ''' HandleTagRead ignores reads unless it is AutoScan.
    ''' </summary>
    Private Enum ReaderState
        Connected
        RFOn
        Idle
        AutoScan
        Paused
        Writing
        Errored
    End Enum

    Private RFIDReaderState As ReaderState
    ''' <summary>
    ''' Supervisor who confirmed the current Save; reset at the start of each Save and of each
    ''' ConfirmBadge read.
    ''' </summary>
    Private AuthorizedBy As EmployeeRecord = Nothing

    ''' <summary>
    ''' The state is set after the controller call, so if that call throws, RFIDReaderState keeps
    ''' its previous value.
    ''' </summary>
    Private Sub StartReader()
        Try
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    SysMgr.L400Ctrl.AutoScanning = True


                Case SystemManager.ReaderType.S002
                    SysMgr.S002Ctrl.AutoScanning = True

            End Select
            Me.RFIDReaderState = ReaderState.AutoScan
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets Idle after stopping the controller, which makes HandleTagRead drop reads and tells the
    ''' Idle checks that scanning may be restarted.
    ''' </summary>
    Private Sub PauseReader()
        Try
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    SysMgr.L400Ctrl.AutoScanning = False


                Case SystemManager.ReaderType.S002
                    SysMgr.S002Ctrl.AutoScanning = False

            End Select
            Me.RFIDReaderState = ReaderState.Idle
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

#End Region
   
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            ' Pausing first keeps reads from being handled while the confirmation box is open;
            ' choosing No resumes scanning.
            PauseReader()
            If lvAssets.Items.Count > 0 Then
                Dim response As MsgBoxResult = MsgBox("You have items checked that have not been saved, are you sure you want to exit?", MsgBoxStyle.YesNo, "Not Saved")
                If response = MsgBoxResult.Yes Then
                    Me.Close()
                Else
                    StartReader()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts a check-in session: badge scanning begins and both direction buttons stay disabled
    ''' until Cancel or Save enables them again.
    ''' </summary>
    Private Sub btnCheckIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckIn.Click

        Try
            CurrentState = AppState.EmployeeBadge
            InOrOutState = AppState.CheckIn

            lvAssets.Enabled = False
            lblMessage.BackColor = Color.YellowGreen
            lblMessage.Text = "Looking for Employee Badge"
            Call StartReader()
            btnCheckIn.BackColor = Color.YellowGreen
            btnCheckOut.BackColor = Color.WhiteSmoke

            btnCheckOut.Enabled = False
            btnCheckIn.Enabled = False

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts a check-out session like Check In, and also enables the location picker until the
    ''' badge is scanned.
    ''' </summary>
    Private Sub btnCheckOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckOut.Click
        Try
            CurrentState = AppState.EmployeeBadge
            InOrOutState = AppState.CheckOut

            Call StartReader()
            lblMessage.BackColor = Color.YellowGreen
            lblMessage.Text = "Scan Employee badge to get started"
            lvAssets.Enabled = False
            btnCheckOut.BackColor = Color.Tomato
            btnCheckIn.BackColor = Color.WhiteSmoke

            btnCheckIn.Enabled = False
            btnCheckOut.Enabled = False
            btnCkOutLoc.Enabled = True

            ' Each check-out session starts with the location "Duty" unless the picker replaces
            ' it.
            CheckedOutLocation = "Duty"
            If CheckedOutLocation = "" Then CheckedOutLocation = "Unknown"

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Discards the scanned list and returns to the idle screen; LastTagID is cleared so the same
    ''' badge or asset can be scanned again straight away.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            lvAssets.Items.Clear()
            lblName.Text = ""
            lblTagID.Text = ""
            CurrentState = AppState.EmployeeBadge
            btnCheckIn.Enabled = True
            btnCheckOut.Enabled = True
            btnCkOutLoc.Enabled = False
            btnCheckIn.BackColor = Color.WhiteSmoke
            btnCheckOut.BackColor = Color.WhiteSmoke
            PauseReader()
            lvAssets.Enabled = False
            LastTagID = 0
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Writes every listed asset back with the new disposition, user and date, after a supervisor
    ''' confirmation when the employee requires one, then resets the screen.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim asset As AssetRecord = Nothing
        Dim lst As New List(Of AssetRecord)
        Try
            BadgeRead = False
            AuthorizedBy = Nothing
            ' An employee whose first name starts with "*" needs a supervisor badge before
            ' anything is saved.
            If SysMgr.CurrentEmployee.FirstName.StartsWith("*") Then
                CurrentState = AppState.ConfirmBadge
                lblMessage.Text = "Scan Supervisor badge to confirm transaction"
                If RFIDReaderState = ReaderState.Idle Then Call StartReader()
                Dim i As Integer
                ' Waits at most 300 × 100 ms, about 30 seconds; DoEvents lets queued BeginInvoke
                ' tag calls run HandleTagRead, which sets BadgeRead on a supervisor badge.
                While Not BadgeRead
                    If i < 300 Then
                        i += 1
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(100)

                    Else
                        ' On timeout nothing is written and the scanned list stays in place. The
                        ' reader stays paused until Save is pressed again, which resets BadgeRead,
                        ' starts it and waits another 30 seconds.
                        PauseReader()
                        MsgBox("No Supervisor badge was scanned - exiting without saving")
                        Exit Sub
                    End If
                End While

            End If
            ' Scanning is stopped through SysMgr and then locally, so RFIDReaderState is Idle and
            ' no read changes the list while it is saved.
            SysMgr.DisableRFIDReader()

            Call PauseReader()

            For Each itm As ListViewItem In lvAssets.Items
                asset = DirectCast(itm.Tag, AssetRecord)
                ' The confirming supervisor is recorded only when one was scanned in this Save.
                If Not AuthorizedBy Is Nothing Then
                    asset.AuthorizedBy = AuthorizedBy.FullName & " - " & AuthorizedBy.EmployeeId
                End If

                Select Case InOrOutState
                    Case AppState.CheckIn

                        ' Check-in marks the item "I", moves the current user to LastUser, and
                        ' clears the user ID, purpose and location.
                        asset.Disposition = "I"
                        asset.LastUser = asset.CurrentUser
                        asset.CurrentUser = SysMgr.CurrentEmployee
                        asset.DateCheckedIn = Now
                        asset.CheckedOutFor = ""
                        asset.CurrentUserID = 0
                        asset.CheckedOutLocation = ""

                    ' Check-out marks the item "O" and records the employee as the current user.
                    Case AppState.CheckOut
                        asset.Disposition = "O"
                        asset.LastUser = asset.CurrentUser
                        asset.CurrentUserID = SysMgr.CurrentEmployee.DB_ID
                        asset.CurrentUser = SysMgr.CurrentEmployee
                        asset.DateCHeckedOut = Now

                        ' Each purpose check is independent; if no option is checked,
                        ' CheckedOutFor keeps whatever value the record already had.
                        If rbDuty.Checked Then
                            asset.CheckedOutFor = "Duty"
                        End If
                        If rbTraining.Checked Then
                            asset.CheckedOutFor = "OST (Offsite Training)"

                        End If
                        If rbRepair.Checked Then
                            asset.CheckedOutFor = "OSR (Offsite Repair)"

                        End If
                        If rbMisc.Checked Then
                            asset.CheckedOutFor = "OOS (Out of Service)"

                        End If

                End Select
                lst.Add(asset)
                ' A failed update is only logged; the loop continues with the remaining items and
                ' the list is still cleared afterwards.
                If Not SysMgr.DBMgr.UpdateAsset(asset) Then
                    LogMsgUncond(LogLevel.Err, "Error updating asset record while checking in or out")
                End If


            Next

            lvAssets.Items.Clear()
            LastTagID = 0
            btnCheckIn.Enabled = True
            btnCheckIn.BackColor = Color.WhiteSmoke
            btnCheckOut.Enabled = True
            btnCheckOut.BackColor = Color.WhiteSmoke

            lblName.Text = ""
            lblTagID.Text = ""
            lblMessage.Text = "Select 'Check In' or 'Check Out'"

            ' After a check-in, the employee is shown any items still recorded against them.
            If Me.InOrOutState = AppState.CheckIn Then

                Dim lstItems As List(Of AssetRecord) = SysMgr.DBMgr.GetAllAssetsForEmployee(SysMgr.CurrentEmployee)
                If lstItems.Count > 0 Then
                    Dim txt As String = SysMgr.CurrentEmployee.FullName & " Still has the following items checked out:  " & vbCrLf
                    For Each assitem As AssetRecord In lstItems
                        txt = txt & assitem.Type & " - " & assitem.SerialNumber & vbCrLf
                    Next
                    MsgBox(txt)
                End If
            End If


        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Manual restart of scanning, for example after a Save timeout left the reader paused.
    ''' </summary>
    Private Sub llStartReader_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        Call StartReader()
    End Sub

    Private Sub btnCkOutLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCkOutLoc.Click
        ' The dialog's selected location replaces the "Duty" default for assets scanned after this
        ' point.
        Dim setLoc As New frmCheckOutLocation(SysMgr.DBMgr.GetAllLocations)
        setLoc.ShowDialog()
        CheckedOutLocation = setLoc.SelectedLocation
    End Sub
End Class
