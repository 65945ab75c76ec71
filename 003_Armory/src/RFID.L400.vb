' Drives one tag reader over Ethernet or a serial port from a single worker loop and reports what
' it does through events. Each pass of ThreadMain does one of two things. When not connected, it
' runs L400InitEntry, which connects and configures the reader and sets mIsConnected only if every
' step succeeds. When connected, it drains queued commands and, while auto-scanning, polls tag
' events. Anything that clears mIsConnected, such as a failed poll, a failed health check or a new
' address or port, makes the next pass reconnect from the start. Direct read and write calls from
' other threads share mReaderLock with the loop.
Option Explicit On

Imports System
Imports System.Threading
Imports System.Threading.Thread
Imports System.Text
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Queue
Imports System.IO.Ports
Imports System.Text.UTF8Encoding
Imports System.ComponentModel
Imports RenleTro
Imports RenleTro.Utility
Imports RenleTro.Threading
Imports RenleTro.Logger
Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.L400

''' <summary>
''' Owns one reader connection driven from a ThreadManager worker thread (ThreadMain).
''' AutoScanning queues CtrlEvent commands for that thread, while the read and write methods
''' call the reader directly on the caller's thread. Each of those calls, and each pass of the
''' thread, holds the reader lock, so their commands don't interleave on the connection.
''' </summary>
Public Class L400Controller
    Inherits ThreadManager

    Private L400Ctrl As New L400Control()
    Private Const ThreadSleep As Integer = 250
    Public L400MuxPattern As MuxPattern

    ''' <summary>
    ''' Carries the arguments of a WriteTagData command to HandleWriteTagData. NbrOfBytes is a byte
    ''' count, and StartBlk is the first 4-byte block index.
    ''' </summary>
    Public Class TagDataToWrite
        Public StartBlk As Byte = 0
        Public NbrOfBytes As Integer = 0
        Public DataToWrite() As Byte = Nothing
        Public TagID() As Byte = Nothing

        Public Sub New()

        End Sub

        Public Sub New(ByVal _StartBlk As Byte, ByVal _NbrOfBytes As Integer, ByVal _DataToWrite() As Byte, ByVal _TagID() As Byte)
            Me.StartBlk = _StartBlk
            Me.NbrOfBytes = _NbrOfBytes
            Me.DataToWrite = _DataToWrite
            Me.TagID = _TagID
        End Sub
    End Class

    Public Event RFIDTagsRead As RFIDTagsReadDelegate
    Public Event StatusChange As StatusChangeDelegate
    Public Event ReaderInformationChange As ReaderInformationChangeDelegate
    Public Event TryTagWriteFinished As TryTagWriteFinishedDelegate

    ''' <summary>
    ''' ProcessCommandQueue acts on every value except ReadTagData, which falls into its empty Case
    ''' Else and is dropped.
    ''' </summary>
    Public Enum ControlCommands
        AutoScanStart
        AutoScanStop
        EventPoll
        GetReaderStatus
        ReadTagData
        WriteTagData
    End Enum

    ''' <summary>
    ''' The unit placed on mCommandQueue. Data is read only for WriteTagData, where it is cast to
    ''' TagDataToWrite.
    ''' </summary>
    Public Class CtrlEvent
        Public EventID As ControlCommands
        Public Data As Object

        Public Sub New(ByVal EventID As ControlCommands)
            Me.New(EventID, Nothing)
        End Sub
        Public Sub New(ByVal EventID As ControlCommands, ByVal Data As Object)
            Me.EventID = EventID
            Me.Data = Data
        End Sub

        ''' <summary>
        ''' Gives "AutoScanStop" for a bare command, or "WriteTagData: " followed by Data's own text
        ''' when Data is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim mString As String = EventID.ToString()
            If Data IsNot Nothing Then
                mString &= ": " & Data.ToString()
            End If
            Return mString
        End Function
    End Class
#Region "Private Constants"
    Private Const CLASS_NAME As String = "L400 Control"
    Private Const MIN_WAKEUP_INTERVAL_MS As Integer = 10000
    Private Const MAX_WAKEUP_INTERVAL_MS As Integer = 60000
    Private Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 10000

#End Region

#Region "Designer Variables"
    ''' <summary>
    ''' Timeout for the WaitAny in ThreadMain. When no command arrives and the poll event is clear
    ''' for this long, the loop pings the reader with SystemGetInformation as a health check.
    ''' </summary>
    Private mWakeupInterval As Integer = DEFAULT_WAKEUP_INTERVAL_MS
#End Region

#Region "Private Member Variables"
    ''' <summary>
    ''' The worker thread and the caller-thread read and write methods both drive this object, and
    ''' mReaderLock keeps their command sequences from interleaving. Several methods reach it
    ''' through the L400Comm property instead of this field.
    ''' </summary>
    Private mL400 As L400Comm = New L400Comm()
    Private mIPAddress As String = "192.168.0.31"
    ''' <summary>
    ''' L400InitEntry tries this port at mBaudRate when the rate is above zero, and every other port
    ''' at 115200.
    ''' </summary>
    Private mComPort As String = "Com3"
    ''' <summary>
    ''' Left at zero unless set, which makes L400InitEntry use 115200 even for the preferred port.
    ''' </summary>
    Private mBaudRate As Integer
    Private mErrorCode As Integer
    Private mErrorMessage As String
    Private mRFConfig As RFConfiguration
    Private mMuxPattern As MuxPattern
    ''' <summary>
    ''' When set, L400InitEntry adds each pattern after clearing the reader's list and adds
    ''' MuxPatterns to the read mode mask.
    ''' </summary>
    Private mMuxConfig() As MuxPattern

    Private mCurrentTask As New ThreadTask()
    ''' <summary>
    ''' Filled from any thread by the AutoScanning setter and drained only by the worker while
    ''' connected. Commands queued while disconnected wait until an init succeeds.
    ''' </summary>
    Private mCommandQueue As BlockingQueue(Of CtrlEvent)
    ''' <summary>
    ''' Set True only at the end of a fully successful L400InitEntry. Every path that clears it
    ''' makes the next ThreadMain pass reinitialise the reader.
    ''' </summary>
    Private mIsConnected As Boolean = False
    Private mUseUSB As Boolean = False

    ''' <summary>
    ''' Changed only on the worker thread, by ProcessCommandQueue and L400AutoScanStop. The
    ''' AutoScanning setter only queues a command, so the getter still shows the old state until the
    ''' queue is drained.
    ''' </summary>
    Private mAutoScanning As Boolean = False
    Private mReaderLock As New Object

    Private mL400ControllerThread As Thread
    Private mAutoScanEvent As ManualResetEvent
    ''' <summary>
    ''' Set when auto-scan starts and reset when it stops. While it is set, WaitAny in ThreadMain
    ''' returns at once, so the loop runs at the pace of its 100 ms shutdown wait.
    ''' </summary>
    Private mPollBufferEvent As ManualResetEvent

    Private mL400Tasks As Queue(Of ThreadTask)
    Private mTask As ThreadTask = New ThreadTask(ReaderTask.Idle)
    ''' <summary>
    ''' Holds the last complete 112-byte image read by GetUserMemory. A failed read leaves the
    ''' earlier image in place.
    ''' </summary>
    Private mTagUserMemory() As Byte

    ''' <summary>
    ''' RFConfig starts as a default-constructed object, so every init sends RFSetConfig unless the
    ''' property is set to Nothing. No mux patterns are sent.
    ''' </summary>
    Public Sub New()

        mL400Tasks = New Queue(Of ThreadTask)()
        mRFConfig = New RFConfiguration()
        mMuxConfig = Nothing

        mL400Tasks = New Queue(Of ThreadTask)()

        mAutoScanEvent = New ManualResetEvent(False)

        mCommandQueue = New BlockingQueue(Of CtrlEvent)(5)
        mPollBufferEvent = New ManualResetEvent(False)
    End Sub

    ''' <summary>
    ''' Sets the preferred port and rate through the properties. No connection is tried until the
    ''' worker thread runs L400InitEntry.
    ''' </summary>
    Public Sub New(CmPrt As String, BdRt As Integer)
        Me.New()
        ComPort = CmPrt
        BaudRate = BdRt
    End Sub

    Public Sub New(ByVal IPAddress As String)
        Me.New()
        Me.mIPAddress = IPAddress
    End Sub

    ''' <summary>
    ''' Keeps a copy made by RFConfiguration's copy constructor, so later changes to the caller's
    ''' object are not sent to the reader.
    ''' </summary>
    Public Sub New(ByVal IPAddress As String, RFConfig As RFConfiguration)
        Me.New(IPAddress)
        mRFConfig = New RFConfiguration(RFConfig)
    End Sub

    ''' <summary>
    ''' Keeps the caller's array itself, and L400InitEntry enumerates it on every reconnect.
    ''' </summary>
    Public Sub New(ByVal IPAddress As String, MuxPattern() As MuxPattern)
        Me.New(IPAddress)
        mMuxConfig = MuxPattern
    End Sub

#End Region

#Region "properties"

    ''' <summary>
    ''' The reader receives this only during L400InitEntry. Setting it does not clear mIsConnected,
    ''' so it takes effect at the next reconnect.
    ''' </summary>
    Public Property RFConfig() As L400.RFConfiguration
        Get
            Return mRFConfig
        End Get
        Set(ByVal value As L400.RFConfiguration)
            mRFConfig = value
        End Set
    End Property

    Public Property MuxPattern() As L400.MuxPattern
        Get
            Return mMuxPattern
        End Get
        Set(ByVal value As L400.MuxPattern)
            mMuxPattern = value
        End Set
    End Property

    ''' <summary>
    ''' A different value clears mIsConnected, so the worker reconnects on its next pass. Assigning
    ''' the same address does nothing.
    ''' </summary>
    Public Property IPAddress() As String
        Get
            Return mIPAddress
        End Get
        Set(ByVal value As String)
            If (value <> Me.mIPAddress) Then
                Me.mIPAddress = value
                mIsConnected = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' A changed port forces a reconnect. The port is only the preferred candidate in the serial
    ''' scan, not the only one tried.
    ''' </summary>
    Public Property ComPort() As String
        Get
            Return mComPort
        End Get
        Set(ByVal value As String)
            If (value <> mComPort) Then
                mComPort = value
                mIsConnected = False
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' When True, L400InitEntry skips the Ethernet attempt and goes straight to the serial scan.
    ''' Changing it does not force a reconnect.
    ''' </summary>
    Public Property UseUSB() As Boolean
        Get
            Return mUseUSB
        End Get
        Set(ByVal value As Boolean)
            mUseUSB = value
        End Set
    End Property

#Region "properties"

    Public Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal value As Integer)
            mBaudRate = value
        End Set
    End Property

#End Region

#Region "properties"

    ''' <summary>
    ''' WriteTag, L400_Write and HandleWriteTagData use whatever object this holds. Replacing it
    ''' does not reset mIsConnected or repeat the configuration.
    ''' </summary>
    Public Property L400Comm() As L400Comm
        Get
            Return mL400
        End Get
        Set(ByVal value As L400Comm)
            mL400 = value
        End Set
    End Property

#End Region

#Region "properties"

    ''' <summary>
    ''' Updated only when the timeout health check in ThreadMain fails.
    ''' </summary>
    Public ReadOnly Property LastErrorCode() As Integer
        Get
            Return mErrorCode
        End Get
    End Property

#End Region

#Region "properties"

    Public ReadOnly Property LastErrorMessage() As String
        Get
            Return mErrorMessage
        End Get
    End Property

#End Region

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mIsConnected
        End Get
    End Property

#Region "properties"

    Public ReadOnly Property CurrentTask() As ReaderTask
        Get
            Return mCurrentTask.Task
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the worker's current state. Setting it only queues AutoScanStart or AutoScanStop,
    ''' which the worker acts on in a later pass.
    ''' </summary>
    Public Property AutoScanning() As Boolean
        Get
            Return mAutoScanning
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mCommandQueue.Enqueue(New CtrlEvent(ControlCommands.AutoScanStart))
            Else
                mCommandQueue.Enqueue(New CtrlEvent(ControlCommands.AutoScanStop))
            End If
        End Set
    End Property

    Public Property TagUserMemory() As Byte()
        Get
            Return mTagUserMemory
        End Get

        Set(ByVal value() As Byte)
            mTagUserMemory = value
        End Set
    End Property

#Region "Public Functions"

    ''' <summary>
    ''' Runs GetUserMemory on the caller's thread under the reader lock. Returns the 112-byte image,
    ''' or Nothing when any block fails all its retries.
    ''' </summary>
    Public Function GetTagUserMemory(ByVal TID() As Byte) As Byte()

        Dim mTagUserMemory() As Byte = Nothing

        Try

            SyncLock mReaderLock
                mTagUserMemory = Me.GetUserMemory(TID)
            End SyncLock

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error in L400InitEntry:  {0}", ex.Message)
        End Try

        Return mTagUserMemory

    End Function

    ''' <summary>
    ''' Writes synchronously on the caller's thread instead of queueing WriteTagData. NbrOfBlks
    ''' reaches HandleWriteTagData as its byte count.
    ''' </summary>
    Public Function WriteTagBuff(p1stBlock As Byte, NbrOfBlks As Integer, BlkData() As Byte, TID() As Byte) As Boolean
        Dim CmdCtrl As CtrlEvent
        Dim tagToDataWrite As TagDataToWrite
        Dim TagWriteStart As Boolean = False
        Dim TagWriteFinished As Boolean = False

        tagToDataWrite = New TagDataToWrite(p1stBlock, NbrOfBlks, BlkData, TID)

        Dim TagDataStatus As Boolean = False

        SyncLock mReaderLock
            TagDataStatus = HandleWriteTagData(p1stBlock, NbrOfBlks, BlkData, TID)
        End SyncLock

        Return TagDataStatus

    End Function

    ''' <summary>
    ''' Writes 28 blocks from the first 112 bytes of TagData, so a shorter array raises an
    ''' exception, which is logged, and the method returns False. Because a ByVal array still refers
    ''' to the caller's array, the Reverse below flips the caller's TID in place.
    ''' </summary>
    Public Function WriteTag(ByVal TagData() As Byte, ByVal TID() As Byte) As Boolean
        Dim TagWritten As Boolean = False
        Dim Status As Boolean
        Dim Data() As Byte = New Byte(3) {}
        Dim WriteLvl As Int16 = 0       ' The status of every write is checked

        Try

            Array.Reverse(TID)
            SyncLock mReaderLock
                For TagBlockPos As Integer = 0 To 27       ' 28 Tag Blocks to write ( 4 bytes per Tag Block ie: 112 / 4 = 28)

                    For IndPos As Integer = 0 To 3            ' 0 to 3
                        ' Block n takes bytes 4n to 4n+3. For block 2 that is bytes 8 to 11, then
                        ' reversed so byte 11 is sent first.
                        Data(IndPos) = TagData((TagBlockPos * 4) + IndPos)
                    Next

                    Array.Reverse(Data)

                    Status = False
                    WriteLvl = 0

                    ' Makes up to five attempts per block. After each failure the RF field is
                    ' switched off and on again, with pending UI messages processed in between.
                    Do Until (Status = True) Or (WriteLvl = 5)
                        Status = L400Comm.ISO15693WriteSingleBlock(TagBlockPos, Data, TID)
                        WriteLvl += 1
                        If Status = False Then
                            L400Comm.TurnRFOff()
                            My.Application.DoEvents()
                            L400Comm.TurnRFOn()
                        End If
                    Loop

                    ' The first block that fails all five attempts ends the write. Blocks already
                    ' written stay on the tag.
                    If Status = False Then
                        TagWritten = False
                        Return TagWritten
                    Else
                        TagWritten = True
                    End If

                Next
            End SyncLock

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error in L400InitEntry:  {0}", ex.Message)
            TagWritten = False
        End Try

        Return TagWritten

    End Function
    ''' <summary>
    ''' Writes a UTF-8 string to an ISO 15693 tag, one 4-byte block at a time from block 0. Nothing
    ''' is written unless the worker is running and TagData is set. The WriteOptionFlag argument is
    ''' replaced by the tag ID test below.
    ''' </summary>
    Public Function L400_Write(TagData As String, BlockSize As Byte, TagID As ULong, WriteOptionFlag As Boolean) As Boolean
        Dim Status As Boolean = False
        Dim TagNameSpace As Boolean

        Dim data8 As Byte()
        Dim ID8 As Byte()
        Dim myUTF8Encoding As New System.Text.UTF8Encoding()
        Dim Data As Byte()
        Dim ID As Byte()
        Dim TagIDStr As String
        Dim Empty8 As Byte()
        Dim ScanOn As Boolean
        Dim err As Boolean
        Dim cnt As Integer


        ' Reversing BitConverter's bytes puts the most significant byte first on a little-endian
        ' host. For example, an ID printing as "E007000000000001" sends byte E0 first.
        ID8 = BitConverter.GetBytes(TagID)
        TagIDStr = TagID.ToString("X16")


        ScanOn = False
        err = False


        Empty8 = Nothing

        Data = New Byte(3) {}
        Array.Reverse(ID8)

        ' The write option follows the ID prefix, not the caller's flag. It is sent as Iso15693
        ' parameter 10 below.
        If TagIDStr.StartsWith("E007") Then
            WriteOptionFlag = True
        Else
            WriteOptionFlag = False
        End If

        SyncLock mReaderLock
            If Me.IsRunning Then
                If TagData IsNot Nothing Then


                    Dim Length As Long = myUTF8Encoding.GetByteCount(TagData)
                    Dim Interval As Long = BlockSize
                    Dim divisions As Short = CType(Length \ Interval, Short)
                    Dim extra As Long
                    Dim tag As String = "   "

                    ' Pads to a multiple of 4 with spaces: 10 UTF-8 bytes with BlockSize 4 gives
                    ' extra 2, so 2 spaces are added, making 12. This assumes BlockSize is 4, so 4
                    ' - extra stays between 1 and 3 and fits the three-space pad string.
                    Dim remainder As Long = Math.DivRem(Length, Interval, extra)

                    If extra > 0 Then
                        TagData = TagData + tag.Substring(0, 4 - extra)
                    End If

                    data8 = myUTF8Encoding.GetBytes(TagData)

                    ' Sets the last block index. For example, 12 padded bytes with BlockSize 4
                    ' give cnt 2, so blocks 0 to 2 are written. The indexing below steps by 4
                    ' whatever BlockSize is.
                    cnt = (data8.Length \ BlockSize) - 1


                    ' This queues a stop for the worker thread. The reader lock keeps the
                    ' thread's polls off the reader until the writes below are done.
                    AutoScanning = False

                    If WriteOptionFlag Then
                        L400Comm.TagSetParam(TagType.Iso15693, 10, 1)
                    Else
                        L400Comm.TagSetParam(TagType.Iso15693, 10, 0)
                    End If


                    L400Comm.RFIsOn(ScanOn)

                    If ScanOn = False Then
                        ScanOn = L400Comm.TurnRFOn
                    End If

                    If ScanOn Then

                        err = L400Comm.ReadIsReading(err)
                        If err = True Then
                            L400Comm.ReadStop()
                        End If

                        For pos As Integer = 0 To cnt
                            Data(0) = data8(pos * 4)
                            Data(1) = data8(pos * 4 + 1)
                            Data(2) = data8(pos * 4 + 2)
                            Data(3) = data8(pos * 4 + 3)

                            Array.Reverse(Data)

                            ' Makes up to three plain attempts, then two more, each after cycling
                            ' the RF field: five in all.
                            Status = L400Comm.ISO15693WriteSingleBlock(pos, Data, ID8)
                            If Status = False Then
                                Status = L400Comm.ISO15693WriteSingleBlock(pos, Data, ID8)
                            End If

                            If Status = False Then
                                Status = L400Comm.ISO15693WriteSingleBlock(pos, Data, ID8)
                            End If

                            If Status = False Then
                                L400Comm.TurnRFOff()
                                L400Comm.TurnRFOn()
                                Status = L400Comm.ISO15693WriteSingleBlock(pos, Data, ID8)
                            End If

                            If Status = False Then
                                L400Comm.TurnRFOff()
                                L400Comm.TurnRFOn()
                                Status = L400Comm.ISO15693WriteSingleBlock(pos, Data, ID8)
                            End If

                            ' Returning here leaves the lock without reaching the TurnRFOff below,
                            ' and blocks written earlier stay on the tag.
                            If Status = False Then
                                Return Status
                            End If

                        Next

                    End If

                End If


            End If

            ' Runs even when nothing was written because the worker was not running or TagData was
            ' Nothing.
            L400Comm.TurnRFOff()
        End SyncLock

        Return Status

    End Function

    ''' <summary>
    ''' Only pVal reaches the reader, as Iso15693 parameter 10. It goes through SetWriteOptFlg
    ''' without taking mReaderLock.
    ''' </summary>
    Public Sub SetWriteOptionFlag(ByVal WriteOptFlag As Boolean, pVal As Integer)
        SetWriteOptFlg(WriteOptFlag, pVal)
    End Sub

#End Region

    Public Overrides ReadOnly Property Name() As String
        Get
            Return CLASS_NAME
        End Get
    End Property


    Protected Overrides Sub ThreadMain()

        Dim CommandCounter As Integer = 0
        ' WaitAny reports the lowest signalled index. Shutdown comes first, then the queue's wait
        ' handle, then the poll event.
        Dim waitHandles() As WaitHandle = New WaitHandle() {ShutdownEvent, mCommandQueue.WaitDequeue, mPollBufferEvent}

        Dim RequestShutdown As Boolean = False

        Do

            Try

                SyncLock mReaderLock
                    ' While disconnected, queued commands are not processed. Each pass tries
                    ' L400InitEntry instead.
                    If mIsConnected Then

                        While Not mCommandQueue.IsEmpty
                            ProcessCommandQueue(mCommandQueue.Dequeue())
                        End While

                        If mAutoScanning Then
                            GetTagsThreadEntry()
                        End If

                    Else
                        L400InitEntry()
                    End If
                End SyncLock

                ' This 100 ms wait both paces the loop and catches shutdown. Continue Do jumps to
                ' the Loop While test, which now ends the loop.
                If ShutdownEvent.WaitOne(100, False) Then
                    If mAutoScanning Then
                        mPollBufferEvent.Reset()

                        mL400.ReadStop()
                        mL400.TurnRFOff()
                    End If

                    RequestShutdown = True
                    Continue Do
                End If

                ' A queue or poll signal lands in the empty Case Else and simply starts the next
                ' pass. Only a full wakeup interval with no signal reaches the health check. A
                ' failed init is therefore retried about every 10.1 s, or about every 100 ms while
                ' the poll event is still set.
                Select Case WaitHandle.WaitAny(waitHandles, mWakeupInterval, False)

                    Case WaitHandle.WaitTimeout
                        SyncLock mReaderLock
                            If Not mL400.SystemGetInformation(Nothing) Then
                                mErrorCode = mL400.LastStatusCode
                                mErrorMessage = mL400.LastStatusMessage

                                RaiseEvent StatusChange(Me, ReaderTask.Errored)

                                mIsConnected = False
                            End If
                        End SyncLock

                    Case Else

                End Select

            Catch ex As Exception
                ' An exception reports Errored but leaves mIsConnected as it was, so the loop goes
                ' on with the same connection state.
                RaiseEvent StatusChange(Me, ReaderTask.Errored)
            End Try

        Loop While Not RequestShutdown

        ' Cleanup after the loop. RFIsOn is consulted only when the ReadIsReading call itself
        ' fails, and then the link is closed and Stopped is raised.
        mIsConnected = False


        Dim RFisOn As Boolean = False
        Dim ReadisReading As Boolean = False

        If mL400.ReadIsReading(ReadisReading) Then
            If ReadisReading Then
                mL400.ReadStop()
                mL400.TurnRFOff()
            End If
        ElseIf mL400.RFIsOn(RFisOn) Then
            If RFisOn Then
                mL400.TurnRFOff()
            End If
        End If

        mL400.Disconnect()

        RaiseEvent StatusChange(Me, ReaderTask.Stopped)


    End Sub

#Region "Private Functions"

    ''' <summary>
    ''' Runs on the worker thread inside mReaderLock, so every handler it calls holds the lock for
    ''' its whole run.
    ''' </summary>
    Private Sub ProcessCommandQueue(ByVal CMD As CtrlEvent)
        Select Case CMD.EventID

            Case ControlCommands.AutoScanStart

                If Not mAutoScanning Then

                    ' AndAlso skips ReadStart when TurnRFOn fails. A failed start raises no event,
                    ' and the command is not requeued.
                    If mL400.TurnRFOn AndAlso mL400.ReadStart Then
                        mAutoScanning = True

                        RaiseEvent StatusChange(Me, ReaderTask.AutoInventory)

                        mPollBufferEvent.Set()
                    End If

                End If

            Case ControlCommands.AutoScanStop
                L400AutoScanStop()

            Case ControlCommands.EventPoll
                GetTagsThreadEntry()

            Case ControlCommands.GetReaderStatus
                UpdateReaderInformationThreadEntry()

            ' The write result is discarded and no event is raised for it.
            Case ControlCommands.WriteTagData
                Dim d As New TagDataToWrite()
                d = CType(CMD.Data, TagDataToWrite)
                HandleWriteTagData(d.StartBlk, d.NbrOfBytes, d.DataToWrite, d.TagID)
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Connects, then sends a fixed chain of setup commands in which each step runs only if every
    ''' earlier one succeeded. The first failure skips the rest, leaving mIsConnected False, so the
    ''' next ThreadMain pass starts over.
    ''' </summary>
    Private Sub L400InitEntry()

        Dim CurrentMode As LCDMode
        Dim foundCom As String = ""
        Dim connectStatus As Boolean = False
        Dim ReadStatus As Boolean = False
        Dim ReadModeMask As ReadModeMask = 0

        RaiseEvent StatusChange(Me, ReaderTask.Initializing)


        If Not mUseUSB Then

            If mL400.IsConnected Then mL400.Disconnect()
            mL400.ConnectEthernet(mIPAddress, 4000)

            Try
                ' An exception here leaves connectStatus False, so the serial scan below is tried.
                connectStatus = mL400.SystemGetInformation(Nothing)
            Catch ex As Exception

            End Try

        End If

        If connectStatus Then
            RaiseEvent ReaderInformationChange(Me, mL400.ReaderSystemInformation)
        Else
            If mL400.IsConnected Then mL400.Disconnect()
            Dim Comports As String() = SerialPort.GetPortNames()
            Try

                ' The sort is by string, so "COM10" is tried before "COM2". The first port
                ' that answers SystemGetInformation is kept; ComPort is tried at BaudRate when
                ' that is set, and other ports at 115200 baud.
                Array.Sort(Comports)

                For Each Com As String In Comports
                    Try
                        AppLogger.LogMsgUncond(LogLevel.DEBUG, "trying com " & Com)
                        mL400.ConnectSerial(Com, If(mBaudRate > 0 AndAlso String.Equals(Com, mComPort, StringComparison.OrdinalIgnoreCase), mBaudRate, 115200))
                        connectStatus = mL400.SystemGetInformation(Nothing)
                        If connectStatus = True Then
                            AppLogger.LogMsgUncond(LogLevel.DEBUG, "Found on " & Com)
                            foundCom = Com
                            RaiseEvent ReaderInformationChange(Me, mL400.ReaderSystemInformation)
                            Exit For
                        End If
                    Catch e As Exception
                        AppLogger.LogMsgUncond(LogLevel.DEBUG, "No reader found on " & Com)
                    End Try
                    If foundCom <> "" Then
                        Exit For
                    End If
                Next

                ' The exception is caught and logged just below. connectStatus stays False, so the
                ' rest of the setup is skipped.
                If Not connectStatus Then
                    Throw New Exception("No compatible tag reader was found")
                End If

            Catch ex As Exception
                AppLogger.LogMsgUncond(LogLevel.ERR, "Error in L400InitEntry:  {0}", ex.Message)
            End Try
        End If


        If connectStatus Then
            connectStatus = mL400.LCDGetMode(CurrentMode)
        End If
        If connectStatus Then
            ' The LCD is rewritten only when it is not already in custom message mode, so a
            ' reconnect does not resend the text.
            If CurrentMode <> LCDMode.CustomMessage Then
                If connectStatus Then
                    connectStatus = mL400.LCDSetMode(LCDMode.CustomMessage)
                End If
                If connectStatus Then
                    connectStatus = mL400.LCDDisplayMessage(LCDLine.Top, "Powered By")
                End If
                If connectStatus Then
                    connectStatus = mL400.LCDDisplayMessage(LCDLine.Bottom, " RenleTro")
                End If
            End If

        End If


        Dim v As Boolean = False

        ReadModeMask = 0

        ' A read left running from before is stopped, and the field turned off, before the reader
        ' is reconfigured.
        If connectStatus Then
            connectStatus = mL400.ReadIsReading(v)
        End If
        If connectStatus Then
            If v Then
                connectStatus = mL400.ReadStop()
            End If

        End If

        If connectStatus Then
            mL400.TurnRFOff()
        End If

        'clear muxpatterns because they will otherwise accumulate in the hardware.  
        If connectStatus Then
            connectStatus = mL400.MuxClearPatterns()
        End If


        If connectStatus AndAlso
            mRFConfig IsNot Nothing Then

            connectStatus = mL400.RFSetConfig(mRFConfig)

        End If

        If connectStatus AndAlso
            mMuxConfig IsNot Nothing Then

            ' Stops at the first pattern the reader rejects. The MuxPatterns flag is still added,
            ' but the failed status skips every later step.
            For Each mPattern As MuxPattern In mMuxConfig
                connectStatus = mL400.MuxAddPattern(mPattern)
                If Not connectStatus Then
                    Exit For
                End If
            Next

            ReadModeMask = ReadModeMask Or RenleTro.RFID.TagSys.L400.ReadModeMask.MuxPatterns
        End If


        If connectStatus Then
            connectStatus = mL400.EventSetMask(TagEventMask.SignalChanged)
        End If

        If connectStatus Then
            connectStatus = mL400.ReadSetModeMask(ReadModeMask)
        End If

        ' Tag parameters are sent as index and value pairs, as they stand. A single rejected value
        ' stops the init here.
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso18000_3m3, 2, 1)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso18000_3m3, 3, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso18000_3m3, 0, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso18000_3m3, 1, 6)
        End If


        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 10, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 8, &HFFFF)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 6, &H4S)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 7, &H1CS)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 9, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 4, &H1S)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 3, &H0S)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 0, 1)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 1, 1)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.Iso15693, 11, 0)
        End If


        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.IcodeSli, 3, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.IcodeSli, 0, 1)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.IcodeSli, 2, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.IcodeSli, 4, 0)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.IcodeSli, 5, 2)
        End If
        If connectStatus Then
            connectStatus = mL400.TagSetParam(TagType.IcodeSli, 1, 16)
        End If

        If connectStatus Then
            ' RF is switched on last, only after the whole configuration has been accepted.
            connectStatus = mL400.TurnRFOn()
        End If

        If connectStatus Then

            mIsConnected = True
            RaiseEvent StatusChange(Me, ReaderTask.Idle)
        Else
            ' disconnect and clean up
            If CInt(mL400.LastStatusCode) < 0 Then
                Shutdown()
                RaiseEvent StatusChange(Me, ReaderTask.Errored)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Polls queued tag events once. Each event is copied into an L400TagReport, and the whole
    ''' batch is raised together. A failed poll with a status other than NewSuccess drops the
    ''' connection.
    ''' </summary>
    Private Sub GetTagsThreadEntry()
        Dim EventList As New List(Of TagEvent)()
        Dim TagReportList As New List(Of L400TagReport)()
        Dim TagWriteStatus As Boolean = False
        Dim UserMemory() As Byte = Nothing
        Dim UID() As Byte = Nothing

        Try

            If Not mL400.EventsPoll(EventList, False) Then
                If mL400.LastStatusCode <> StatusCodes.NewSuccess Then

                    RaiseEvent StatusChange(Me, ReaderTask.Errored)
                    mIsConnected = False

                End If

            End If

        Catch ex As Exception

            RaiseEvent StatusChange(Me, ReaderTask.Errored)

            mIsConnected = False

        End Try

        If EventList.Count > 0 Then

            For Each e As TagEvent In EventList
                UID = e.TagData

                Dim oTagReport As New L400TagReport()

                oTagReport.Channel = e.Channel
                oTagReport.EventType = e.EventType
                oTagReport.SetTagData(e.TagData)
                oTagReport.TagInfo = e.TagInfo
                oTagReport.TagSignal = e.TagSignal
                oTagReport.TagType = e.TagType
                oTagReport.TimeStamp = e.TimeStamp

                TagReportList.Add(oTagReport)
            Next

            ' Handlers run on the worker thread while it holds mReaderLock. Monitor locks are
            ' reentrant, so a handler may call GetTagUserMemory directly, but waiting on another
            ' thread that needs the lock would stall the loop.
            RaiseEvent RFIDTagsRead(Me, TagReportList)

        End If

    End Sub
    ''' <summary>
    ''' Resets the poll event first, so the loop stops spinning even if the stop fails.
    ''' mAutoScanning is cleared only when both ReadStop and TurnRFOff succeed. Otherwise later
    ''' passes keep polling.
    ''' </summary>
    Private Sub L400AutoScanStop()
        mPollBufferEvent.Reset()
        If mAutoScanning Then

            If mL400.ReadStop() AndAlso mL400.TurnRFOff() Then
                mAutoScanning = False

                RaiseEvent StatusChange(Me, ReaderTask.Idle)
            End If

        End If

    End Sub

    ''' <summary>
    ''' A failed information request drops the connection, so the next pass reinitialises the
    ''' reader.
    ''' </summary>
    Private Sub UpdateReaderInformationThreadEntry()

        If Not mL400.SystemGetInformation(Nothing) Then

            RaiseEvent StatusChange(Me, ReaderTask.Errored)
            mIsConnected = False
        Else

            RaiseEvent ReaderInformationChange(Me, mL400.ReaderSystemInformation)
        End If


    End Sub

    ''' <summary>
    ''' Reads blocks 0 to 27 into a 112-byte buffer, reversing each block's 4 bytes back into tag
    ''' order. It returns the buffer only when every block was read, and Nothing otherwise, because
    ''' the local result is assigned only on full success.
    ''' </summary>
    Private Function GetUserMemory(pTagID() As Byte) As Byte()
        Dim mTagUserMemory() As Byte
        Dim pos As Int16
        Dim Status As Boolean = False
        Dim TagWrited As Boolean = False
        Dim readOutData() As Byte
        Dim UserMem() As Byte
        Dim RFstatus As Boolean
        Dim readStatus As Boolean

        Try
            Dim RFisOn As Boolean = False
            Dim ReadisReading As Boolean = False


            UserMem = Nothing

            UserMem = New Byte(111) {}

            readOutData = Nothing

            RFstatus = False
            readStatus = False

            mL400.ReadIsReading(RFisOn)
            mL400.ReadIsReading(ReadisReading)

            mL400.RFIsOn(RFisOn)

            If Not RFisOn Then

                mL400.TurnRFOn()

            End If


            pos = 0


            For PosBlk As Integer = 0 To 27
                ' pos counts consecutive failures and goes back to 0 after a success, so each
                ' block gets up to five tries.
                Do Until (readStatus = True) Or (pos = 5)
                    readStatus = mL400.ISO15693ReadSingleBlock(PosBlk, readOutData, pTagID)
                    If readStatus = True Then
                        pos = 0
                        Exit Do
                    Else
                        pos += 1
                    End If
                Loop
                If readStatus = False Then
                    ' RFstatus is used here as the failure flag that stops the result from being
                    ' stored.
                    RFstatus = True
                    Exit For
                Else
                    ' Cleared so the Do loop runs again for the next block. Left True, the next
                    ' block would be skipped and keep zeros.
                    readStatus = False
                    If Not readOutData Is Nothing Then
                        Array.Reverse(readOutData)

                        UserMem((PosBlk * 4)) = readOutData(0)
                        UserMem((PosBlk * 4) + 1) = readOutData(1)
                        UserMem((PosBlk * 4) + 2) = readOutData(2)
                        UserMem((PosBlk * 4) + 3) = readOutData(3)
                        readOutData = Nothing

                    End If
                End If

            Next
            If Not UserMem Is Nothing And Not RFstatus Then

                Me.TagUserMemory = UserMem
                mTagUserMemory = UserMem

            End If

            RFstatus = False

            RFstatus = mL400.RFIsOn(RFstatus)


        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error in GetUserMemory:  {0}", ex.Message)
        End Try

        Return mTagUserMemory
    End Function

    ''' <summary>
    ''' Writes whole 4-byte blocks once each, with no retries and no byte reversal, and stops at the
    ''' first failure. If the worker is not running, the full init runs here on the caller's thread.
    ''' </summary>
    Private Function HandleWriteTagData(ByVal p1stBlk As Byte, ByVal BlksToWrite As Integer, ByVal Data() As Byte, ByVal pTID() As Byte) As Boolean
        Dim TagWrited As Boolean = False
        Dim DataWritten As Boolean = False
        Dim WrtBlks() As Byte = Nothing


        WrtBlks = New Byte(3) {}
        Dim RFisOn As Boolean = False
        Dim ReadisReading As Boolean = False

        If Not IsRunning Then
            L400InitEntry()
        End If


        L400Comm.RFIsOn(RFisOn)

        If Not RFisOn Then
            RFisOn = L400Comm.TurnRFOn()
        End If

        If mL400.ReadIsReading(True) Then
            mL400.ReadStop()
        End If
        Dim c As Integer

        ' BlksToWrite is a byte count, and only whole 4-byte blocks are written. For example,
        ' 8 bytes run to block 1, and 14 bytes run to block 2.
        For c = p1stBlk To (BlksToWrite \ 4) - 1


            ' Data is indexed by absolute block number, so it must hold the image from block 0.
            ' For example, p1stBlk 2 with 16 bytes writes blocks 2 and 3 from Data(8) to Data(15).
            WrtBlks(0) = Data((c * 4))
            WrtBlks(1) = Data((c * 4) + 1)
            WrtBlks(2) = Data((c * 4) + 2)
            WrtBlks(3) = Data((c * 4) + 3)
            DataWritten = mL400.ISO15693WriteSingleBlock(c, WrtBlks, pTID)
            If Not DataWritten Then
                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' WriteOptFlg is not used. PrmVal alone is sent as Iso15693 parameter 10.
    ''' </summary>
    Private Sub SetWriteOptFlg(ByVal WriteOptFlg As Boolean, ByVal PrmVal As Integer)
        Dim Param As Byte = 10

        mL400.TagSetParam(TagType.Iso15693, Param, PrmVal)

    End Sub

    ''' <summary>
    ''' Uses its own connection object and leaves the controller untouched. It connects, pings,
    ''' disconnects, and returns False on any exception after trying to close the port.
    ''' </summary>
    Public Shared Function DetectReader(ByVal ComPort As String, Optional ByVal BaudRate As Integer = 115200) As Boolean
        Dim status As Boolean = False

        Dim l400 As L400Comm = New L400Comm()

        Try
            l400.ConnectSerial(ComPort, BaudRate)
            If l400.IsConnected Then
                If l400.SystemGetInformation(Nothing) Then
                    status = True
                Else
                    status = False
                End If
            Else
                status = False
            End If

            l400.Disconnect()
            l400 = Nothing
        Catch ex As Exception
            status = False
            Try
                If l400 IsNot Nothing AndAlso l400.IsConnected Then l400.Disconnect()
            Catch
            End Try
        End Try

        Return status

    End Function

#End Region

    ''' <summary>
    ''' Task is the value CurrentTask reports for mCurrentTask, which the parameterless constructor
    ''' sets to Idle.
    ''' </summary>
    Public Class ThreadTask
        Public DataToWrite() As Byte
        Public WriteOptionFlag As Boolean
        Public UID() As Byte = Nothing
        Public Task As ReaderTask

        Public Sub New()
            Task = ReaderTask.Idle
        End Sub
        Public Sub New(ByVal Task As ReaderTask)
            Me.Task = Task
        End Sub
    End Class


#Region "Private Enumerations"

#End Region

#Region "Private Variables"

#End Region


    Public Delegate Sub RFIDTagsReadDelegate(ByVal sender As L400Controller, ByVal TagList As List(Of L400TagReport))
    Public Delegate Sub StatusChangeDelegate(ByVal sender As L400Controller, ByVal Status As ReaderTask)
    Public Delegate Sub ReaderInformationChangeDelegate(ByVal sender As L400Controller, ByVal ReaderInfo As SystemInformation)
    Public Delegate Sub TryTagWriteFinishedDelegate(ByVal sender As L400Controller, ByVal _Result As Boolean)

    ''' <summary>
    ''' Values raised through StatusChange. Initializing marks the start of an init, Idle a
    ''' successful connect or stopped scan, AutoInventory a started scan, Errored a failure, and
    ''' Stopped the end of the worker thread.
    ''' </summary>
    Public Enum ReaderTask As Byte
        Idle = 0
        Initializing = 1
        AutoInventory = 4
        WriteTagData = 5
        ICode1AutoInventory = 6
        ReadTagData = 7
        GetReaderStatus = 8
        Stopped = 254
        Errored = 255
    End Enum

End Class
