' Runs an RFID reader (L400 or S002, chosen from settings) and, for each new tag it reads, looks
' the tag up in the database as an employee and/or asset. It shows the database record beside the
' text decoded from the tag's user memory, and flags an employee badge whose ID or handgun serial
' differs from the database. Load starts the controller and hooks its status event, subscribes to
' the shared SysMgr tag events, then switches auto scanning on. Controller and tag events arrive
' on other threads and are reposted to the UI thread with BeginInvoke. RFIDReaderState is updated
' there by the status handlers and polled by HandleTagRead. Closing reverses the startup: scanning
' off, RF off, handlers detached, controller shut down.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Imports System.Text

Imports RenleTro.Logger
Imports RenleTro

Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.L400
Imports RenleTro.RFID.TagSys.S002
Imports RenleTro.Utility
Imports RenleTro.RFID
Imports System.Text.UTF8Encoding
Imports NapexCommon

Public Class frmReadTag
    ''' <summary>
    ''' Set on the first FormClosing so the shutdown sequence below runs at most once.
    ''' </summary>
    Private booIsClosing As Boolean


    ''' <summary>
    ''' Only the controller matching Reader_Type is created and the other stays Nothing.
    ''' HandleTagRead uses a non-Nothing mL400Ctrl to decide where tag memory comes from.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing

    '---ScanFlash Variables
    Private mScanFlashState As Integer = 0
    ''' <summary>
    ''' The timer alternates between these two colours, and index 0 is also the resting colour once
    ''' flashing stops.
    ''' </summary>
    Private mScanFlashColors() As Color = New Color() {Color.LimeGreen, Color.LightGreen}
    ''' <summary>
    ''' Hex ID of the last tag accepted, or of the last repeat. It is compared only with the next
    ''' read, so reading A, B, A treats the second A as new.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Raw ID of the most recent read, set even for repeats and zero IDs. Button1 reads the badge
    ''' from it.
    ''' </summary>
    Private LastTagUint As ULong
    Private EditOnly As Boolean

    Private AllHandGunSerialNumbers As List(Of String)
    Private FormIsLoading As Boolean = True


    ''' <summary>
    ''' Text decoded from the current tag's user memory. It is reset to an empty string for each new
    ''' tag and stays empty when no memory bytes are available.
    ''' </summary>
    Private TagData As String = ""
    Private encText As New System.Text.UTF8Encoding
    Private TagEmpRec As EmployeeRecord = Nothing

#Region "Form Events"


    ''' <summary>
    ''' The order matters: auto scanning is stopped before RF is turned off, and the status handler
    ''' is removed before shutdown, so no status event reaches a closing form.
    ''' </summary>
    Private Sub frmReadTag_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not booIsClosing Then
            booIsClosing = True
            If mL400Ctrl IsNot Nothing OrElse mS002Ctrl IsNot Nothing Then
                DisableRFIDReader()
                ' The branch follows Reader_Type, not which field is set, so it relies on the
                ' controller for that type having been created at startup.
                Select Case Globals.SysMgr.Reader_Type
                    Case SystemManager.ReaderType.L400
                        'Shutdown the RFID system that we started 

                        mL400Ctrl.L400Comm.TurnRFOff()
                        RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                        mL400Ctrl.Shutdown()
                        mL400Ctrl = Nothing


                    Case SystemManager.ReaderType.S002
                        'Shutdown the RFID system that we started 

                        mS002Ctrl.S002Comm.TurnRFOff()
                        RemoveHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                        mS002Ctrl.ShutdownWithWait(250)

                End Select
            End If
            ' SysMgr is global and outlives the form, so these handlers must be removed or tag
            ' events would keep calling into this closed form.
            RemoveHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            RemoveHandler Globals.SysMgr.TagData, AddressOf sysmgr_HandleTagData

        End If
    End Sub

    ''' <summary>
    ''' StartUpSystem runs before the tag events are subscribed. DoEvents then lets queued messages,
    ''' such as posted status updates, run before auto scanning is switched on.
    ''' </summary>
    Private Sub frmReadTag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            StartUpSystem()

            AddHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            AddHandler Globals.SysMgr.TagData, AddressOf sysmgr_HandleTagData


            My.Application.DoEvents()
            EnableRFIDReader()

            Button1.Visible = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

#Region "RFID Reader Methods"


    ''' <summary>
    ''' The reader type setting maps "L400" to L400, and every other value, empty included, to S002.
    ''' The Case Else that throws can therefore not be reached from this mapping. Any startup
    ''' failure is shown in a message box and leaves the controller unstarted.
    ''' </summary>
    Private Sub StartUpSystem()

        Try

            'Get the proper Reader Type
            Select Case My.Settings.ReaderType
                Case "S002"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case "L400"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select

            'Start-Up the Readers
            Select Case Globals.SysMgr.Reader_Type

                Case SystemManager.ReaderType.L400
                    Dim cfgMucArray() As L400.MuxPattern
                    ReDim cfgMucArray(1)
                    Dim rr As Integer

                    ' Builds one mux pattern per antenna: rr=0 gives masks 1 (channel 0) at
                    ' inventory power, and rr=1 gives masks 2 (channel 1) at check-out window
                    ' power. Emit and receive masks are equal, so each antenna listens on its own
                    ' channel.
                    For rr = 0 To 1
                        cfgMucArray(rr) = New L400.MuxPattern
                        cfgMucArray(rr).RFTagType = L400.TagType.EPC_C1G2
                        cfgMucArray(rr).EmitChannelMask = 1 << rr
                        cfgMucArray(rr).RcvChannelMask = 1 << rr
                        cfgMucArray(rr).PhaseShiftMask = 0

                        If rr = 1 Then

                            ' A power setting that does not convert to UInt16 throws here and ends
                            ' startup through the Catch below.
                            cfgMucArray(rr).OutPutPower_mW = CType(My.Settings.CheckOutWindowAntennaPower, UInt16)
                        Else

                            cfgMucArray(rr).OutPutPower_mW = CType(My.Settings.InventoryAntennaPower, UInt16)
                        End If

                        cfgMucArray(rr).MaxTime_ms = 200
                        cfgMucArray(rr).MaxRounds = 5
                    Next

                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, cfgMucArray)
                    ' UseUSB is assigned after construction but before Start.
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB


                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    ' Stored on SysMgr because EnableRFIDReader reaches the controller through
                    ' Globals, not through this form's field.
                    Globals.SysMgr.L400Ctrl = mL400Ctrl

                Case SystemManager.ReaderType.S002


                    ' An empty COM port setting falls back to "Com3".
                    If Not String.IsNullOrEmpty(My.Settings.S002ComPort) Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    End If

                    mS002Ctrl.Start()
                    Globals.SysMgr.S002Ctrl = mS002Ctrl
                    ' Pushes an Idle status directly so the label shows "On-Line" before the
                    ' controller raises any event.
                    UpdateS002State(S002Controller.ReaderTask.Idle)
                Case Else

                    Throw New Exception("Reader Type is unknown")

            End Select

            ' This runs after the Idle update above has stopped the flasher. For S002 the timer
            ' therefore runs from startup until the next status other than AutoInventory stops it.
            tmrScanFlasher.Enabled = True

        Catch ex As Exception

            MsgBox(Utilities.getFullErrorMessage(ex))

        End Try
    End Sub


    ''' <summary>
    ''' The flasher is stopped first for non-scanning states, because a later tick would overwrite
    ''' the colours set below. It is restarted after the colours for AutoInventory are set.
    ''' </summary>
    Private Sub UpdateL400State(ByVal Status As L400Controller.ReaderTask)

        'Disable Scan flaser if not in AutoScan mode  
        If Status <> L400Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(False)


        Select Case Status
            Case L400Controller.ReaderTask.AutoInventory
                RFIDReaderState = ReaderState.AutoScan
                tsslReaderStatus.Text = "(( Scanning ))"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen

            Case L400Controller.ReaderTask.Errored
                RFIDReaderState = ReaderState.Errored
                tsslReaderStatus.Text = "Error"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red

                'Turn RFID on after an error
                mL400Ctrl.L400Comm.TurnRFOn()

            Case L400Controller.ReaderTask.GetReaderStatus
                RFIDReaderState = ReaderState.GetReaderStatus
                tsslReaderStatus.Text = "Getting Status"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen

            Case L400Controller.ReaderTask.Idle
                RFIDReaderState = ReaderState.Idle
                tsslReaderStatus.Text = "On-Line"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen

            Case L400Controller.ReaderTask.Initializing
                RFIDReaderState = ReaderState.Initializing
                tsslReaderStatus.Text = "Initializing"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.Yellow


            Case L400Controller.ReaderTask.Stopped
                RFIDReaderState = ReaderState.Stopped
                tsslReaderStatus.Text = "Stopped"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red

            Case Else
                ' CStr on an enum yields its numeric value, so an unlisted task shows as, for
                ' example, "? 7 ?".
                tsslReaderStatus.Text = "? " & CStr(Status).ToString & " ?"
                RFIDReaderState = ReaderState.Unknown
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red

        End Select


        ''Re-Enable the Scan flash if necessary
        If Status = L400Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(True)
    End Sub


    ''' <summary>
    ''' Controller events arrive off the UI thread. BeginInvoke reposts this same handler
    ''' asynchronously, so the controller is not blocked. Any failure here, BeginInvoke included, is
    ''' only logged.
    ''' </summary>
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try

            If Me.InvokeRequired Then
                BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), sender, Status)
            Else
                UpdateL400State(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.CriticalError, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors UpdateL400State, except that an error does not turn RF back on, and Idle is redrawn
    ''' as scanning while AutoScanning is set.
    ''' </summary>
    Private Sub UpdateS002State(ByVal Status As S002Controller.ReaderTask)


        'Disable Scan flaser if not in AutoScan mode  
        If Status <> S002Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(False)

        Select Case Status

            Case S002Controller.ReaderTask.AutoInventory
                RFIDReaderState = ReaderState.AutoScan
                tsslReaderStatus.Text = "(( Scanning ))"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen

            Case S002Controller.ReaderTask.Errored
                RFIDReaderState = ReaderState.Errored
                tsslReaderStatus.Text = "Error"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red

            Case S002Controller.ReaderTask.GetReaderStatus
                RFIDReaderState = ReaderState.GetReaderStatus
                tsslReaderStatus.Text = "Getting Status"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen

            Case S002Controller.ReaderTask.Idle
                RFIDReaderState = ReaderState.Idle
                tsslReaderStatus.Text = "On-Line"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.LimeGreen

                ' Idle while auto scanning is redisplayed as AutoInventory, so the label keeps
                ' flashing. It recurses only one level, because the AutoInventory case does not
                ' recurse.
                If mS002Ctrl.AutoScanning Then
                    UpdateS002State(S002Controller.ReaderTask.AutoInventory)
                End If

            Case S002Controller.ReaderTask.Initializing
                RFIDReaderState = ReaderState.Initializing
                tsslReaderStatus.Text = "Initializing"
                tsslReaderStatus.ForeColor = Color.Black
                tsslReaderStatus.BackColor = Color.Yellow

            Case S002Controller.ReaderTask.Stopped
                RFIDReaderState = ReaderState.Stopped
                tsslReaderStatus.Text = "Stopped"
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red

            Case Else
                tsslReaderStatus.Text = "? " & CStr(Status).ToString & " ?"
                RFIDReaderState = ReaderState.Unknown
                tsslReaderStatus.ForeColor = Color.White
                tsslReaderStatus.BackColor = Color.Red

        End Select

        'Reenable the ScanFlasher
        If Status = S002Controller.ReaderTask.AutoInventory Then FlashRFIDScanning(True)

    End Sub

    ''' <summary>
    ''' Same marshalling pattern as the L400 handler: the call is reposted to the UI thread and
    ''' failures are logged only.
    ''' </summary>
    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try

            If Me.InvokeRequired Then
                BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), Sender, Status)
            Else
                UpdateS002State(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.CriticalError, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub


    ''' <summary>
    ''' XOR 1 toggles the index between 0 and 1, so the background alternates colours on every tick,
    ''' every 500 ms once FlashRFIDScanning(True) has set the interval.
    ''' </summary>
    Private Sub tmrScanFlasher_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    ''' <summary>
    ''' Starting resets the index to 0, so the first tick shows colour 1. Stopping restores colour
    ''' 0, which is why the state updates call this before setting their own colours.
    ''' </summary>
    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State Then
            'Start the flasing
            mScanFlashState = 0
            tmrScanFlasher.Interval = 500
            tmrScanFlasher.Enabled = True
        Else
            'Stop the flasher
            tmrScanFlasher.Enabled = False
            tsslReaderStatus.BackColor = mScanFlashColors(0)
        End If
    End Sub

    'After the DB and Form have been completely initialized, let's enable the RFID reader
    Private Sub EnableRFIDReader()


        ' RFIDReaderState is set to AutoScan at once rather than waiting for a status event. If
        ' the controller was never created, the resulting exception is shown in a message box.
        Try

            Select Case Globals.SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    Globals.SysMgr.L400Ctrl.AutoScanning = True
                Case SystemManager.ReaderType.S002
                    Globals.SysMgr.S002Ctrl.AutoScanning = True
            End Select
            RFIDReaderState = ReaderState.AutoScan
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try


    End Sub

    'Before we close the form we will need to shutdown the AutoScan Mode
    Private Sub DisableRFIDReader()

        ' Uses the form's fields, and any type other than L400 is treated as S002. DoEvents lets
        ' queued status updates run so RFIDReaderState can move on.
        Try
            If (Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400) Then
                mL400Ctrl.AutoScanning = False
                My.Application.DoEvents()
            Else
                mS002Ctrl.AutoScanning = False
                My.Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

#End Region


#Region "TagRead"

    ''' <summary>
    ''' Reposts itself to the UI thread, then handles an ID-only read, so TagMem stays Nothing.
    ''' </summary>
    Private Sub sysmgr_HandleTagRead(ByVal TagID As System.UInt64)

        Try
            If Me.InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), TagID)
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' This event carries the tag's memory bytes. They are used when no L400 controller exists,
    ''' since the L400 path reads memory itself.
    ''' </summary>
    Private Sub sysmgr_HandleTagData(ByVal TagID As System.UInt64, ByVal TagMem() As Byte)

        Try
            If Me.InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDataDelegate(AddressOf sysmgr_HandleTagData), TagID, TagMem)
            Else
                HandleTagRead(TagID, TagMem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Ignores zero IDs and immediate repeats, then stops scanning for a new tag and looks it up as
    ''' employee and asset. It then fills rtbTag with the decoded tag text and rtbDB with the
    ''' database fields plus any badge mismatch messages. Scanning is not restarted here; the start
    ''' link does that.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As UInt64, Optional ByVal TagMem() As Byte = Nothing)
        Dim sTagID As String = ""
        Dim empRec As EmployeeRecord = Nothing
        Dim empBagerec As EmployeeRecord = Nothing
        Dim AsstRec As AssetRecord = Nothing
        Dim AsstTagRec As AssetRecord = Nothing
        Dim boolAsstTag As Boolean = False
        Dim boolEmpTag As Boolean = False
        Dim Encoding As UTF8Encoding = New UTF8Encoding
        Dim Memdata() As Byte = Nothing


        Try

            ' Set before the zero check, so a zero ID also overwrites it and Button1 then reports
            ' "No Tag read".
            LastTagUint = TagID
            ' X16 gives 16 upper-case, zero-padded hex digits, so 255 becomes "00000000000000FF".
            ' This string is the key for the duplicate check and both database lookups.
            sTagID = TagID.ToString("X16")
            ' TagID is unsigned, so this only rejects 0.
            If TagID < 1 Then Exit Sub

            If sTagID = LastTagID Then
                'Duplicate Read
                lblStatusMessage.Text = "Duplicate Tag"
                LastTagID = sTagID
                Exit Sub
            End If

            'New Read
            LastTagID = sTagID
            lblTagID.Text = sTagID
            lblStatusMessage.Text = "Found Tag"
            rtbDB.Text = ""
            rtbTag.Text = ""
            TagData = ""


            'Turn off RFID scanning until we are done.
            DisableRFIDReader()

            'First handle the tags we have already read.

            If Globals.SysMgr.DBMgr.EmployeeExists(sTagID) Then
                boolEmpTag = True
                empRec = Globals.SysMgr.DBMgr.GetEmployeeByTagID(sTagID)
            End If

            If Globals.SysMgr.DBMgr.AssetExists(sTagID) Then
                boolAsstTag = True
                AsstRec = Globals.SysMgr.DBMgr.GetAssetByTagID(sTagID)

            End If

            'Wait until the RFID scanning is complete before trying to reenable it.
            While RFIDReaderState <> ReaderState.Idle AndAlso RFIDReaderState <> ReaderState.Errored AndAlso RFIDReaderState <> ReaderState.Stopped

                My.Application.DoEvents()
            End While


            ' The hex ID is turned back into bytes for the L400 user-memory read. Without L400 the
            ' event's bytes are used, and an ID-only read leaves TagData empty.
            Dim b() As Byte = RenleTro.Utility.Misc.HexStringToByteArray(sTagID)
            If mL400Ctrl IsNot Nothing Then
                Memdata = mL400Ctrl.GetTagUserMemory(b)
            Else
                Memdata = TagMem
            End If
            If Not Memdata Is Nothing Then
                ' User memory is decoded as UTF-8 text and shown as-is in rtbTag.
                TagData = Encoding.GetString(Memdata)
            End If

            'See if we need to create an asset record
            Try
                If boolAsstTag Then
                    ' TagData is never Nothing here, so parsing is attempted for every asset tag.
                    ' A parse failure is swallowed and leaves AsstTagRec as Nothing.
                    If TagData IsNot Nothing Then AsstTagRec = New AssetRecord(TagData, TagID)
                End If
            Catch ex As Exception
            End Try

            'See if we need to create a badge record
            Try
                If boolEmpTag Then
                    ' A badge parse failure is swallowed and leaves empBagerec as Nothing, which
                    ' skips the mismatch checks below.
                    If TagData IsNot Nothing Then empBagerec = New EmployeeRecord(TagData)
                End If
            Catch ex As Exception
            End Try

            Dim errMsg As String = ""
            Dim buff As String = ""
            Dim tagOutput As String = ""


            'Show whay we read off the tag

            tagOutput = TagData


            'Show what we have in the DB
            If boolAsstTag Then

                If Not AsstRec Is Nothing Then

                    ' The asset text starts buff with "=", and the employee text is appended after
                    ' it.
                    buff = "Asset Type:  " & AsstRec.Type & vbCrLf
                    buff &= "Asset ID: " & AsstRec.AssetID & vbCrLf
                    buff &= "Serial Number:  " & AsstRec.SerialNumber & vbCrLf
                    buff &= "InService Date:  " & AsstRec.InserviceDate & vbCrLf
                    buff &= "Monthly Inspection Date:  " & AsstRec.InspectionDate1 & vbCrLf
                    buff &= "Quarterly Inspection Date:  " & AsstRec.InspectionDate2 & vbCrLf
                    buff &= "Semi-Annual Inspection Date:  " & AsstRec.InspectionDate3 & vbCrLf
                    buff &= "Checked Out Date:  " & AsstRec.DateCHeckedOut & vbCrLf
                    buff &= "Shift:  " & AsstRec.Shift & vbCrLf

                End If
            End If

            If boolEmpTag Then
                ' empRec comes from the lookup above. If it is Nothing, the exception goes to the
                ' outer Catch and both text boxes stay empty.
                buff &= "Employee Name:  " & empRec.FullName & vbCrLf
                buff &= "Employee ID:  " & empRec.EmployeeId & vbCrLf
                buff &= "Shift:  " & empRec.Shift & vbCrLf
                buff &= "Qualifications:  " & vbCrLf

                ' Qualifications are reloaded from the database by DB_ID and stored on the record
                ' before listing.
                empRec.Qualifications = Globals.SysMgr.DBMgr.GetAllEmployeeQualifications(empRec.DB_ID)
                If Not empRec.Qualifications Is Nothing Then
                    For Each qual In empRec.Qualifications
                        buff &= "   Qual = " & qual.QualDescription & vbCrLf
                        buff &= "      Qual Date = " & qual.DateQualified.ToShortDateString & vbCrLf
                        buff &= "      Qual Expires  " & qual.ExpirationDate.ToShortDateString & vbCrLf

                    Next
                End If


                'VErify Employee info
                If (empRec IsNot Nothing) And (empBagerec IsNot Nothing) Then
                    If empRec.EmployeeId <> empBagerec.EmployeeId Then
                        errMsg = "Employee ID from Database (" & empRec.EmployeeId & ") does not match what is on the employee badge:  " & empBagerec.EmployeeId & vbCrLf
                    End If
                    If empRec.HandGunSerialNumber <> empBagerec.HandGunSerialNumber Then
                        errMsg &= "Handgun Serial Number from database (" & empRec.HandGunSerialNumber & ") does not match what is on the employee badge:  " & empBagerec.HandGunSerialNumber & vbCrLf

                    End If

                End If

            End If


            'Show whay we read off the tag
            rtbTag.Text = tagOutput
            rtbDB.Text = buff & errMsg

        Catch ex As Exception
            ' Errors are logged unconditionally and not shown to the user.
            AppLogger.LogMsgUncond(LogLevel.CriticalError, "Error in HandleTagRead {0}", ex.Message)

        Finally
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Hidden at load. It reads the badge for the most recent tag ID through SysMgr and shows the
    ''' result in a message box. Nothing from the read gives "Data was not read from the tag".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim buff As String = ""

        Try


            If LastTagUint > 0 Then

                Dim e1 As EmployeeRecord = Globals.SysMgr.ReadEmployeeBadge(LastTagUint)

                If e1 IsNot Nothing Then
                    buff = "Badge Read:" & vbCrLf
                    buff &= e1.FirstName & " " & e1.LastName & vbCrLf
                    buff &= "Employee ID = " & e1.EmployeeId & vbCrLf
                    buff &= "HG Serial:  " & e1.HandGunSerialNumber & vbCrLf
                    ' A badge with Nothing for qualifications shows "No Qualifications".
                    If Not e1.Qualifications Is Nothing Then
                        For Each qual In e1.Qualifications
                            buff &= "    Qual: " & qual.QualDescription & vbCrLf
                            buff &= "    Obtained: " & qual.DateQualified & vbCrLf
                            buff &= "    Expires: " & qual.ExpirationDate & vbCrLf

                        Next
                    Else
                        buff &= "No Qualifications"
                    End If
                    MsgBox(buff)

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

    ''' <summary>
    ''' The form's own view of the reader, mapped from both controllers' ReaderTask values.
    ''' Connected, RFOn, Paused and Writing are not assigned anywhere in this form.
    ''' </summary>
    Private Enum ReaderState
        Initializing
        Connected
        RFOn
        Idle
        AutoScan
        Paused
        Writing
        Errored
        GetReaderStatus
        Stopped
        Unknown

    End Enum

    ''' <summary>
    ''' Written by the state updates and EnableRFIDReader, and polled by HandleTagRead's wait loop.
    ''' All of these run on the UI thread because status events are marshalled.
    ''' </summary>
    Private RFIDReaderState As ReaderState


    ''' <summary>
    ''' Switches auto scanning back on, which HandleTagRead turns off for every new tag.
    ''' </summary>
    Private Sub llStartReader_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        EnableRFIDReader()
    End Sub
End Class
