' Lets an operator pick an employee from a list and move that employee's badge to a newly scanned
' RFID tag. On load the form starts whichever reader, L400 or S002, the settings choose,
' subscribes to the SysMgr tag events and fills the employee list. Selecting an employee sets
' CurrentEmployee and turns scanning on. Each tag event is marshalled to the UI thread and passed
' to HandleTagRead, which rejects tags already tied to an employee or asset, asks for
' confirmation, saves the new tag ID and then writes the employee's tag string into the tag
' through WriteTag. Reader status events drive the status strip label, which blinks while
' scanning, and closing the form unsubscribes the events and shuts down the active controller.
Imports NapexCommon.Utilities
Imports RenleTro.Logger
Imports RenleTro.RFID.TagSys.L400
Imports RenleTro.RFID.TagSys.S002

Public Class frmDuplicateBadge

    ''' <summary>
    ''' Guards FormClosing so that the shutdown runs once, because that handler calls Me.Close,
    ''' which raises FormClosing again.
    ''' </summary>
    Dim booIsClosing As Boolean

    ''' <summary>
    ''' Only the controller matching SysMgr.Reader_Type is created in StartUpSystem, and it is also
    ''' handed to SysMgr. The other field stays Nothing.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing

    ''' <summary>
    ''' Index into mScanFlashColors, toggled between 0 and 1 by the flash timer.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As System.Drawing.Color = {Color.LimeGreen, Color.LightGreen}

    ''' <summary>
    ''' Hex ID of the last tag handled. A tag that matches it is reported as a duplicate and
    ''' ignored, so a badge left on the antenna is not processed again on every read.
    ''' </summary>
    Dim LastTagID As String
    Dim LastTagUint As ULong
    ''' <summary>
    ''' Re-entrancy guard for HandleTagRead. Its message boxes are modal but still pump messages, so
    ''' a read already posted with BeginInvoke can arrive while a tag is being handled.
    ''' </summary>
    Dim HandlingTag As Boolean = False

    Dim EditOnly As Boolean


    Dim AllHandGunSerialNumbers As List(Of String)
    Dim FormIsLoading As Boolean = True

    ''' <summary>
    ''' Record taken from the selected list item. HandleTagRead changes its TagID and saves it. If
    ''' no employee has been selected, the access in HandleTagRead throws, and its Catch logs the
    ''' exception.
    ''' </summary>
    Dim CurrentEmployee As EmployeeRecord

    ''' <summary>
    ''' StartUpSystem catches its own errors, so the handlers are still attached and the list is
    ''' still loaded even when the reader fails to start.
    ''' </summary>
    Private Sub frmDuplicateBadge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            lblInstructions.Text = "This will create a new user badge and disable an existing User badge.  " &
                                   "Make sure this is what you want to do before proceeding.  The newly created badge can be used temporarily or permanantly.  " &
                                   "Please verify the officers identity prior to issueing a new badge.  " & vbCrLf &
                                   "To begin, select an officer from the list"
            StartUpSystem()
            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            AddHandler SysMgr.TagData, AddressOf sysmgr_HandleTagData
            LoadOfficers()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' A Nothing list leaves the view empty. Exceptions are shown to the user, and the view may be
    ''' only partly filled.
    ''' </summary>
    Private Sub LoadOfficers()
        Try
            Dim empList As List(Of EmployeeRecord)
            lvEmployees.Items.Clear()

            empList = SysMgr.DBMgr.GetAllEmployees

            If empList IsNot Nothing Then
                For Each emp In empList
                    lvEmployees.Items.Add(CreateListViewItemFromEmployeeRecord(emp))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Columns are tag ID, first name, last name and shift. The record itself goes into Tag so that
    ''' the selection handler can recover it. If construction throws, the error is logged and
    ''' Nothing is returned, because both paths end with lviReturn as the result.
    ''' </summary>
    Private Function CreateListViewItemFromEmployeeRecord(ByVal EmpRec As EmployeeRecord) As ListViewItem
        Dim lviReturn As ListViewItem = Nothing

        Try
            Try
                lviReturn = New ListViewItem(New String() {EmpRec.TagID, EmpRec.FirstName, EmpRec.LastName, EmpRec.Shift})
                If EmpRec.FirearmsInstructor Then
                    lviReturn.ForeColor = Color.Navy
                End If
                lviReturn.Tag = EmpRec
                Return lviReturn
            Catch ex As Exception
                AppLogger.LogMsgUncond(LogLevel.Warning, "Error Creating ListViewItem:  {0}", ex.Message)
            End Try
        Finally
            CreateListViewItemFromEmployeeRecord = lviReturn
        End Try
    End Function

#Region "System Start-up"

    ''' <summary>
    ''' The ReaderType setting is mapped to the enum first. Any value other than "S002" or "L400",
    ''' including an empty one, falls back to S002.
    ''' </summary>
    Private Sub StartUpSystem()
        Try
            Select Case My.Settings.ReaderType
                Case Is = "S002"
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case Is = "L400"
                    SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select

            Select Case SysMgr.Reader_Type

                Case Is = SystemManager.ReaderType.L400

                    ' CUShort throws OverflowException for a power setting outside 0 to 65535. The
                    ' Catch below reports it with the full error message.
                    Dim rfcfg As New RFConfiguration(TagType.ISO15693,
                                                     1,
                                                     1,
                                                     CUShort(My.Settings.InventoryAntennaPower))
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, rfcfg)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    AddHandler mL400Ctrl.StatusChange, AddressOf Me.mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl

                Case Is = SystemManager.ReaderType.S002
                    If Not String.IsNullOrEmpty(My.Settings.S002ComPort) Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        AddHandler mS002Ctrl.StatusChange, AddressOf Me.mS002ctrl_StatusChange
                    Else
                        ' Used when the S002ComPort setting is empty.
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf Me.mS002ctrl_StatusChange
                    End If
                    mS002Ctrl.Start()
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' Sets the initial status label for S002 directly, since this path does not
                    ' wait for a status event to do it.
                    UpdateS002State(S002Controller.ReaderTask.IDLE)
                Case Else
                    Throw New Exception("Reader Type is unknown")
            End Select

        Catch ex As Exception
            MsgBox(getFullErrorMessage(ex))
        End Try
    End Sub
#End Region
#Region "Tag Reading"
#Region "Reader Subroutines and Functions"


    ''' <summary>
    ''' Flashing is stopped before the label is recoloured, so the timer cannot overwrite the new
    ''' background. It is restarted only after the AutoInventory colours are set. Unknown values
    ''' show their number, for example 7 becomes "? 7 ?".
    ''' </summary>
    Private Sub UpdateL400State(ByVal Status As L400Controller.ReaderTask)
        If Status <> L400Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(False)
        End If
        Select Case Status
            Case Is = L400Controller.ReaderTask.AutoInventory
                tsslReaderStatus.Text = "(( Scanning ))"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen
            Case Is = L400Controller.ReaderTask.Errored
                tsslReaderStatus.Text = "Error"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red
            Case Is = L400Controller.ReaderTask.GetReaderStatus
                tsslReaderStatus.Text = "Getting Status"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen
            Case Is = L400Controller.ReaderTask.IDLE
                tsslReaderStatus.Text = "On-Line"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen
            Case Is = L400Controller.ReaderTask.Initializing
                tsslReaderStatus.Text = "Initializing"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.Yellow
            Case Is = L400Controller.ReaderTask.Stopped
                tsslReaderStatus.Text = "Stopped"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red
            Case Else
                tsslReaderStatus.Text = "? " & CType(Status, Integer).ToString & " ?"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red
        End Select
        If Status = L400Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(True)
        End If
    End Sub

    ''' <summary>
    ''' The controller may raise this from another thread. BeginInvoke reposts the same arguments to
    ''' the UI thread without waiting, and that second call takes the Else branch.
    ''' </summary>
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            If InvokeRequired Then
                BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), sender, Status)
            Else
                UpdateL400State(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors UpdateL400State for the S002 enum, so any change to labels or colours belongs in
    ''' both methods.
    ''' </summary>
    Private Sub UpdateS002State(ByVal Status As S002Controller.ReaderTask)
        If Status <> S002Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(False)
        End If
        Select Case Status
            Case Is = S002Controller.ReaderTask.AutoInventory
                tsslReaderStatus.Text = "(( Scanning ))"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen
            Case Is = S002Controller.ReaderTask.Errored
                tsslReaderStatus.Text = "Error"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red
            Case Is = S002Controller.ReaderTask.GetReaderStatus
                tsslReaderStatus.Text = "Getting Status"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen
            Case Is = S002Controller.ReaderTask.IDLE
                tsslReaderStatus.Text = "On-Line"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen
            Case Is = S002Controller.ReaderTask.Initializing
                tsslReaderStatus.Text = "Initializing"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.Yellow
            Case Is = S002Controller.ReaderTask.Stopped
                tsslReaderStatus.Text = "Stopped"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red
            Case Else
                tsslReaderStatus.Text = "? " & CType(Status, Integer).ToString & " ?"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red
        End Select
        If Status = S002Controller.ReaderTask.AutoInventory Then
            FlashRFIDScanning(True)
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling as mL400Ctrl_StatusChange, for the S002 controller.
    ''' </summary>
    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            If InvokeRequired Then
                BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), Sender, Status)
            Else
                UpdateS002State(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub

    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        ' XOR with 1 flips 0 to 1 and back. At the 500 ms interval the label alternates LimeGreen
        ' and LightGreen once per second.
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State = True Then
            ' Starting from 0 means the first tick switches to LightGreen, because the scanning
            ' colour already set is LimeGreen.
            mScanFlashState = 0
            tmrScanFlasher.Interval = 500
            tmrScanFlasher.Enabled = True
        Else
            tmrScanFlasher.Enabled = False
            ' Leaves index 0 (LimeGreen) behind, which the status update then replaces with its
            ' own colour.
            tsslReaderStatus.BackColor = mScanFlashColors(0)
        End If
    End Sub


    ''' <summary>
    ''' AutoScanning is only changed when it differs from the wanted state, so repeat calls are
    ''' harmless. DoEvents lets pending messages run right after the change. This assumes
    ''' StartUpSystem created the controller; otherwise the field is Nothing and this throws.
    ''' </summary>
    Private Sub EnableRFIDReader()
        If SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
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
    ''' Counterpart of EnableRFIDReader, with the same assumption that the active controller exists.
    ''' </summary>
    Private Sub DisableRFIDReader()
        If SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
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
#End Region

#Region "RFID Tag Handlers"
    ''' <summary>
    ''' TagRead carries only the ID. The event may come from another thread, so it is reposted to
    ''' the UI thread before the shared handler runs.
    ''' </summary>
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), TagID)
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' TagData also carries user memory. It is marshalled the same way and ends in the same
    ''' HandleTagRead.
    ''' </summary>
    Private Sub sysmgr_HandleTagData(ByVal TagID As ULong, Optional ByVal UserMem() As Byte = Nothing)
        Try
            If InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDataDelegate(AddressOf sysmgr_HandleTagData), TagID, UserMem)
            Else
                HandleTagRead(TagID, UserMem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub HandleTagRead(ByVal TagID As ULong, Optional ByVal UserMem() As Byte = Nothing)
        If HandlingTag Then Exit Sub
        HandlingTag = True
        Try
            Dim strTagID As String = ""
            Dim PersonInTag As EmployeeRecord = Nothing
            Dim OldEmployee As EmployeeRecord = Nothing
            Dim AssetInTag As AssetRecord = Nothing
            Dim OldAsset As AssetRecord = Nothing
            Dim PersonAssigned As Boolean = False
            Dim AssetAssigned As Boolean = False
            Dim OldTagID As String = ""
            LastTagUint = TagID
            ' Gives 16 uppercase hex digits, zero padded, for example 255 becomes
            ' "00000000000000FF". This is the form used for the database lookups and for
            ' CurrentEmployee.TagID.
            strTagID = TagID.ToString("X16")


            '************** ACTION: VERIFY TAG **************
            lblTagID.Text = strTagID

            ' A tag ID of 0 only updates the tag label; nothing else happens.
            If TagID >= 1 Then
                ' LastTagID is kept even when a tag is rejected below. Scanning the same tag again
                ' is therefore reported as a duplicate until a different tag has been read.
                If strTagID = LastTagID Then
                    lblStatusMessage.Text = "Duplicate Tag"
                    LastTagID = strTagID
                    Exit Sub
                Else
                    LastTagID = strTagID
                    lblTagID.Text = strTagID
                    lblStatusMessage.Text = "Found Tag"
                    ' Reading stops here so that no further tag events are queued while the
                    ' message boxes below are open. A modal box still processes posted messages,
                    ' so a read that was already queued is ignored while this one is being
                    ' handled.
                    DisableRFIDReader()
                    '*************** ACTION:  Verify the ID is a valid ID ********
                    'First check if tag is already being used
                    If SysMgr.DBMgr.EmployeeExists(strTagID) Then
                        AssetAssigned = True
                        PersonInTag = SysMgr.DBMgr.GetEmployeeByTagID(strTagID)
                        MsgBox("This tag is already in use by " & PersonInTag.FullName & ".  It cannot be used for another asset or employee until it has been dis-associated")
                        Me.lblInstructions.Text = "Scan a new badge"
                        ' Scanning is turned back on so that another badge can be tried. The
                        ' Finally then calls EnableRFIDReader again, which does nothing because
                        ' scanning is already on.
                        EnableRFIDReader()
                        Exit Sub
                    ElseIf SysMgr.DBMgr.AssetExists(strTagID) Then
                        PersonAssigned = True
                        AssetInTag = SysMgr.DBMgr.GetAssetByTagID(strTagID)
                        MsgBox("This tag is already in use by another asset.  It cannot be used for another asset or employee until it has been dis-associated")
                        Me.lblInstructions.Text = "Scan a new badge"
                        EnableRFIDReader()
                        Exit Sub
                    Else
                        'generate New Tag
                        OldTagID = Me.CurrentEmployee.TagID
                        ' The new ID is put on the record before the prompt. It is restored when
                        ' the user answers No, and in the Finally below when the update fails, so
                        ' the in-memory record keeps matching the database.
                        Me.CurrentEmployee.TagID = strTagID
                        Dim answer As MsgBoxResult = MsgBox("You are about to re-assign the badge for " & Me.CurrentEmployee.FullName & ".  " &
                                                            "Are you sure you want to continue?  The old badge will no longer be valid.  " & vbCrLf & "If you are going to continue, make sure the new badge is on the antenna.", _
                                                            MsgBoxStyle.YesNo, "Re-assign badge?")
                        If answer = MsgBoxResult.No Then
                            Me.CurrentEmployee.TagID = OldTagID
                            EnableRFIDReader()
                            Exit Sub
                        End If
                        lblInstructions.Text = "Upating Database with new employee information"
                        'Perform the Updates
                        Dim Updated As Boolean = False
                        ' The Finally also runs if UpdateEmployee throws. That exception then
                        ' reaches the outer Catch and is only logged.
                        Try
                            Updated = SysMgr.DBMgr.UpdateEmployee(Me.CurrentEmployee)
                        Finally
                            If Not Updated Then Me.CurrentEmployee.TagID = OldTagID
                        End Try
                        If Updated Then
                            lblInstructions.Text = "Updating existing employee data"
                            ' The tag string is taken from the record after it has been saved with
                            ' the new TagID.
                            Dim TagString As String = Me.CurrentEmployee.TagString
                            lblInstructions.Text = "Writing new data to tag"
                            ' A failed write is retried once. If both attempts fail, the database
                            ' already holds the new ID, which is why the message says check-in and
                            ' check-out should still work.
                            If WriteTag(TagString, 4, TagID) Then
                                lblInstructions.Text = "New tag is ready for use.  The old tag will no longer work"
                                MsgBox("This tag is now ready to use.  The old tag will no longer work.  " & _
                                        "You can switch back to the old tag at any time by using this same process")
                            Else
                                If WriteTag(TagString, 4, TagID) Then
                                    lblInstructions.Text = "New tag is ready for use.  The old tag will no longer work"
                                    MsgBox("This tag is now ready to use.  The old tag will no longer work.  " & _
                                            "You can switch back to the old tag at any time by using this same process")
                                Else
                                    lblInstructions.Text = "The write to the Tag's user memory was unsuccessful." & vbCrLf &
                                     "However, the employee should be able to check-in and check- out assets."
                                End If

                            End If
                        Else
                            MsgBox("Unable to update new employee information.  This operation has failed totally")
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error in HandleTagRead {0}", ex.Message)
        Finally
            ' Every exit path clears the guard and restarts scanning. This also covers WriteTag,
            ' whose L400 branch leaves AutoScanning off.
            HandlingTag = False
            EnableRFIDReader()
        End Try
    End Sub

#End Region
#End Region
#Region "Tag Writing"
    ''' <summary>
    ''' The data is padded with spaces or cut to exactly 112 characters; for example, 40 characters
    ''' get 72 spaces, and 150 keep only the first 112. UTF-8 is then applied, so characters outside
    ''' ASCII make the byte array longer than 112. BlockSize is passed in but is not read here.
    ''' </summary>
    Private Function WriteTag(ByVal TagData As String, ByVal BlockSize As Byte, ByVal TagID As ULong) As Boolean
        Dim blnRetVal As Boolean = False
        Dim btaValue() As Byte
        Dim FillCharacter As Char = " "
        Dim enc As New System.Text.UTF8Encoding


        ' BitConverter uses the machine's byte order, which is little-endian on x86 and x64. The
        ' L400 write receives the ID in that order.
        Dim mTagID As Byte() = BitConverter.GetBytes(TagID)
        Dim stringTagID As String = TagID.ToString("X16")
        Dim L400WasScanning As Boolean = False
        Dim L400IsOn As Boolean = False
        Dim FailSafe As Integer = 0
        Dim ISO15693 As Boolean
        ' ISO15693 is chosen by the "E007" ID prefix. It selects the parameter value set on the
        ' L400 and is passed through to the S002 write.
        If stringTagID.StartsWith("E007") Then ISO15693 = True Else ISO15693 = False
        Dim numBytes As Integer = TagData.Length

        If numBytes < 112 Then
            For i = numBytes To 111
                TagData = TagData & FillCharacter
            Next
        Else
            TagData = TagData.Substring(0, 112)
        End If

        btaValue = enc.GetBytes(TagData)
        If SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
            ' Before setting the tag parameter, the L400 is taken out of auto scanning and
            ' continuous reading and its RF is switched off. RF is switched back on before the
            ' write.
            mL400Ctrl.AutoScanning = False
            L400WasScanning = mL400Ctrl.L400Comm.ReadIsReading(L400WasScanning) 'Stop scanning if we are
            If L400WasScanning Then mL400Ctrl.L400Comm.ReadStop() 'Turn off ReadAuto
            mL400Ctrl.L400Comm.RFIsOn(L400IsOn)
            If L400IsOn Then L400IsOn = mL400Ctrl.L400Comm.TurnRFOff() 'Turn off RF
            If ISO15693 Then
                mL400Ctrl.L400Comm.TagSetParam(TagType.ISO15693, 10, 1) 'Set Word address for next operation
            Else
                mL400Ctrl.L400Comm.TagSetParam(TagType.ISO15693, 10, 0) 'Set Word address for next operation
            End If
            mL400Ctrl.L400Comm.RFIsOn(L400IsOn)
            If Not L400IsOn Then L400IsOn = mL400Ctrl.L400Comm.TurnRFOn 'Turn on RF
            blnRetVal = mL400Ctrl.WriteTag(btaValue, mTagID)
        Else
            Dim mIndex As Integer
            ' On the S002, tags whose ID starts with "E005" are written with index 3; all others
            ' use index 0.
            If stringTagID.StartsWith("E005") Then
                mIndex = 3
            Else
                mIndex = 0
            End If
            blnRetVal = mS002Ctrl.WriteTag(TagID, mIndex, btaValue, ISO15693)
        End If
        Return blnRetVal
    End Function
#End Region

    ''' <summary>
    ''' Calling Me.Close from inside FormClosing raises this event again. The booIsClosing check
    ''' makes that second pass do nothing. The controllers are shut down through the SysMgr
    ''' references set in StartUpSystem.
    ''' </summary>
    Private Sub frmReadTag_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Stop the RFID
        If booIsClosing = False Then
            booIsClosing = True
            RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            RemoveHandler SysMgr.TagData, AddressOf sysmgr_HandleTagData
            Select Case SysMgr.Reader_Type
                Case Is = SystemManager.ReaderType.L400
                    SysMgr.L400Ctrl.Shutdown()
                Case Is = SystemManager.ReaderType.S002
                    SysMgr.S002Ctrl.Shutdown()
            End Select
            Me.Close()
        End If
    End Sub

    Private Sub tmrScanFlasher_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick

    End Sub

    Private Sub lvEmployees_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEmployees.SelectedIndexChanged
        Try

            ' SelectedIndexChanged also fires when the selection is cleared, so the count is
            ' checked before item 0 is read.
            If lvEmployees.SelectedItems IsNot Nothing AndAlso lvEmployees.SelectedItems.Count > 0 AndAlso lvEmployees.SelectedItems(0) IsNot Nothing Then

                Me.CurrentEmployee = DirectCast(lvEmployees.SelectedItems(0).Tag, EmployeeRecord)
                If Me.CurrentEmployee IsNot Nothing Then
                    lblInstructions.Text = "Place the new tag over the antenna to read the new tag ID.  " & CurrentEmployee.FullName & "'s badge will be transferred to the new one."
                    ' Scanning is enabled through SysMgr here, not through the form's own
                    ' EnableRFIDReader.
                    SysMgr.EnableRFIDReader()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closing runs the FormClosing cleanup, which detaches the tag handlers and shuts down the
    ''' reader.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
