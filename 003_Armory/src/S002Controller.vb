Imports System.Threading
Imports RenleTro.RFID.TagSys.S002
Imports RenleTro.RFID
Imports RenleTro.RFID.ISO15693
Imports RenleTro.Threading
Imports RenleTro.Utility

Public Class S002Controller
    Inherits ThreadManager

    Private Const ThreadSleep As Integer = 250

    Public Delegate Sub RFIDTagsReadDelegate(ByVal sender As S002Controller, ByVal TagReport As List(Of ISOTagReport))
    Public Delegate Sub StatusChangeDelegate(ByVal sender As S002Controller, ByVal Status As ReaderTask)
    Public Delegate Sub InputLevelChangeDelegate(ByVal sender As S002Controller, ByVal InputLevel As Byte)
    Public Delegate Sub GetIOLevelDelegate(ByVal sender As S002Controller, ByVal IOStatus As S00xIO)
    Public Delegate Sub ReaderInformationChangeDelegate(ByVal sender As S002Controller, ByVal ReaderInfo As String)
    Public Delegate Sub ISOTagIdReadDelegate(ByVal ISOTagInfo As TagInfo)

    ''' <summary>
    ''' Except where AutoScanning is set, these events are raised on the worker thread. Windows
    ''' Forms handlers must marshal to the UI thread before touching controls.
    ''' </summary>
    Public Event RFIDTagsRead As RFIDTagsReadDelegate
    Public Event StatusChange As StatusChangeDelegate
    Public Event InputLevelChange As InputLevelChangeDelegate
    Public Event GetIOLevel As GetIOLevelDelegate
    Public Event ReaderInformationChange As ReaderInformationChangeDelegate
    Public Event ISOTagIdRead As ISOTagIdReadDelegate

#Region " Class Members "

    Private Const CLASS_NAME As String = "S00x Control"
    Private Const MIN_WAKEUP_INTERVAL_MS As Integer = 10000
    Private Const MAX_WAKEUP_INTERVAL_MS As Integer = 60000
    Private Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 10000

    Private mWakeupInterval As Integer = DEFAULT_WAKEUP_INTERVAL_MS
    Private mS002 As New S002Comm
    Private mComPort As String = "COM1"
    Private mErrorCode As Integer
    Private mErrorMessage As String
    Private mCurrentTask As New ThreadTask
    Private mCommandQueue As BlockingQueue(Of ControlCommands)
    Private mIsConnected As Boolean = False
    Private mAutoScanning As Boolean = False
    Private mS00xControlThread As Thread
    Private mAutoScanEvent As ManualResetEvent
    Private mReaderLock As New Object

#End Region

#Region " Constructors "

    Public Sub New()
        mCommandQueue = New BlockingQueue(Of ControlCommands)(5)
        mAutoScanEvent = New ManualResetEvent(False)
    End Sub

    Public Sub New(ByVal ComPort As String)
        Me.New()
        Me.mComPort = ComPort
    End Sub

#End Region

#Region " Private methods "

    Private Sub ProcessCommandQueue(ByVal CMD As ControlCommands)

        Select Case CMD
            Case ControlCommands.AutoScanStart
                If Not mAutoScanning Then
                    mAutoScanning = True
                    RaiseEvent StatusChange(Me, ReaderTask.AutoInventory)
                    mAutoScanEvent.Set()
                End If

            Case ControlCommands.AutoScanStop
                ' The event is reset before the flag is checked, so a stop always clears it, even
                ' when the flag is already False.
                mAutoScanEvent.Reset()
                If mAutoScanning Then
                    mAutoScanning = False
                    RaiseEvent StatusChange(Me, ReaderTask.Idle)
                End If

            Case ControlCommands.ReadTagData

            Case ControlCommands.WriteTagData

            Case ControlCommands.GetReaderStatus
                UpdateReaderInformationThreadEntry()

        End Select
    End Sub

#End Region

#Region " Inherited Properties and Methods "

    ''' <summary>
    ''' This is the worker loop and the only place the controller's own reader traffic runs. It
    ''' connects, drains commands, scans while auto scanning is on, then waits for shutdown, a
    ''' command, the scan event or the keep-alive timeout.
    ''' </summary>
    Protected Overrides Sub ThreadMain()

        Dim WaitTimeout As Integer = 0
        ' WaitAny reports the lowest signalled index, so shutdown is listed first. mAutoScanEvent
        ' is a manual reset event: while it stays set, WaitAny returns at once and the loop scans
        ' again on every pass.
        Dim WaitHandles() As WaitHandle = {ShutdownEvent, mCommandQueue.WaitDequeue, mAutoScanEvent}
        Dim ShutDownThread As Boolean = False

        'This is the worker thread for the S002
        'Task Processing Loop
        Do
            Try

                If Not mIsConnected Then

                    'This thread is responsible for establishing a connection
                    'to the S00x. It helps assure that all potentially blocking
                    'calls occur in the thread and not the UI thread.
                    S00xInitEntry()
                    ' Commands and scanning are skipped until connected. A failed connect is
                    ' retried on the next pass, after at most mWakeupInterval (10000 ms by
                    ' default).
                    GoTo ThreadIdle

                Else

                    'Check the Command Queue.
ProcessCommands:
                    'The command queue is acutally a blocking queue structure.  We only
                    'arrive in this loop when the user has instructed the system to initiate
                    'an action, or when queued tasks are running.  Once the tasks are complete
                    'the controlling thread goes back to sleep until something is added to the
                    'queue.
                    If Not mCommandQueue.IsEmpty Then
                        ' The whole queue is drained before any inventory runs, so queued commands
                        ' take priority over auto scanning.
                        ProcessCommandQueue(mCommandQueue.Dequeue())
                        GoTo ProcessCommands
                    End If

                    'If we are in an auto inventory mode, then service the bits in that queue
                    'Note that the idle case should service the bits that retrieve the IO status.

                    'Check for an inventory update and service it.
                    If mAutoScanning = True Then
                        ISOInventoryThreadEntry()
                    End If

                    'These services do not automatically wake the thread, they're simply
                    'documenting the presence of the service.

                End If

ThreadIdle:
                'Try to bring the thread to an orderly shutdown.
                If ShutdownEvent.WaitOne(100, False) Then
                    If (mAutoScanning = True) Then
                        mAutoScanEvent.Reset()
                    End If
                    ShutDownThread = True

                ElseIf (WaitHandle.WaitAny(WaitHandles, mWakeupInterval, False) = 258) Then
                    Dim bInfoResult As Boolean
                    SyncLock mReaderLock
                        bInfoResult = mS002.UpdateReaderInfo
                    End SyncLock
                    If Not bInfoResult Then
                        mErrorCode = mS002.LastStatusCode
                        mErrorMessage = mS002.LastStatusMessage
                        RaiseEvent StatusChange(Me, ReaderTask.Errored)
                        mIsConnected = False
                    End If
                End If

            Catch ex As Exception
                ' Any exception is reported as Errored and the loop keeps running. mIsConnected is
                ' left unchanged here.
                RaiseEvent StatusChange(Me, ReaderTask.Errored)
            End Try

        Loop Until ShutDownThread = True

        'Bring the reader out of comms.
        mIsConnected = False
        Dim Result As Boolean = False
        ' The disconnect happens only after the loop ends, so no reader call from this thread can
        ' follow it.
        SyncLock mReaderLock
            mS002.Disconnect()
        End SyncLock

        RaiseEvent StatusChange(Me, ReaderTask.Stopped)

    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return CLASS_NAME
        End Get
    End Property

#End Region

#Region " Class Properties "

    Public Property S002Comm() As S002Comm
        Get
            Return mS002
        End Get
        Set(ByVal value As S002Comm)
            mS002 = value
        End Set
    End Property

    Public Property COMPort() As String
        Get
            Return mComPort
        End Get
        Set(ByVal value As String)
            mComPort = value
        End Set
    End Property

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mIsConnected
        End Get
    End Property

    Public ReadOnly Property CurrentTask() As ReaderTask
        Get
            Return mCurrentTask.Task
        End Get
    End Property

    Public Property AutoScanning() As Boolean
        Get
            Return mAutoScanning
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                ' The setter raises AutoInventory at once on the caller's thread.
                ' ProcessCommandQueue raises it again on the worker thread only if scanning was
                ' not already on.
                mCommandQueue.Enqueue(ControlCommands.AutoScanStart)
                RaiseEvent StatusChange(Me, ReaderTask.AutoInventory)
            Else
                mCommandQueue.Enqueue(ControlCommands.AutoScanStop)
            End If
        End Set
    End Property

#End Region

#Region " Background Thread Code "

    'These functions are called by the ThreadMain method of the
    'worker thread.  Everything at this point should be considered
    'part of the background thread and is the ONLY place where 
    'communications between the system and the devices can take place.
    'However, they can be called by other code / threads if desired,
    'this is done through the default method (see below).

    Private Sub S00xInitEntry()
        'This is the entry point for the thread that will initilize
        'communications to the Stationary RFID reader (S00x)

        Dim Result As Boolean = False
        Dim UIDS(7) As Boolean
        Dim LastUIDS(7) As Boolean

        ' 38400 baud matches the default in DetectReader.
        SyncLock mReaderLock
            mS002.Connect(mComPort, 38400)
            Result = mS002.UpdateReaderInfo
        End SyncLock

        'Check to see if we have a comm line up and a power supply online.

        If Result Then
            RaiseEvent ReaderInformationChange(Me, mS002.FirmWareVersion)

            'Setup the reader to read I-Code SLI
            SyncLock mReaderLock
                Result = mS002.TurnRFOn(False)
            End SyncLock
        End If
        ' Each setup step runs only if the one before succeeded. mIsConnected becomes True only
        ' when the info read, RF on and tag type all succeed.
        SyncLock mReaderLock
            If Result Then Result = mS002.SetTagType(TagType.ISO15693)
        End SyncLock
        If Result Then
            mIsConnected = True
            RaiseEvent StatusChange(Me, ReaderTask.Idle)
        Else
            If mS002.LastStatusCode < 0 Then
            End If
        End If

    End Sub

    Private Sub C270InventoryThreadEntry()
        'This method needs to: read the data from the tag that was placed in the chamber,
        'assign that tag an identity (kept track of in the background) and provide
        'access to the user using the system to take out weapons or home defense kits.
        'If this sounds familiar, we need to understand and mitigate the issues that
        'were faced by the Old System.

        Dim TID As ULong = 0
        Dim TagList As New List(Of ULong)(1)

        Try

        Catch ex As Exception
            RaiseEvent StatusChange(Me, ReaderTask.Errored)
            mIsConnected = False

        End Try

    End Sub

    Private Sub ISOInventoryThreadEntry()
        'ISO = Standard SLI Tag - but this uses the chamber just like the C270
        Dim TagList As New List(Of ULong)
        Dim bUserMemory() As Byte
        Dim TagAndMemory As ISOTagReport
        Dim TagReport As New List(Of ISOTagReport)
        Dim tagID_U64 As UInt64
        Try
            Dim bInventoryResult As Boolean
            SyncLock mReaderLock
                bInventoryResult = mS002.ISOInventory(TagList)
            End SyncLock
            If Not bInventoryResult Then
                If mS002.LastStatusCode <> 0 Then
                    RaiseEvent StatusChange(Me, ReaderTask.Errored)
                    mIsConnected = False
                End If
            End If
        Catch ex As Exception
            RaiseEvent StatusChange(Me, ReaderTask.Errored)
            mIsConnected = False
        End Try

        Try
            If (Not (TagList Is Nothing) AndAlso TagList.Count > 0) Then

                'Shut down the automatic scanning to prevent continuous polling
                mAutoScanning = False
                mAutoScanEvent.Reset()

                For Each tagID_U64 In TagList
                    TagAndMemory = New ISOTagReport
                    TagAndMemory.TID = tagID_U64

                    bUserMemory = BitConverter.GetBytes(tagID_U64)
                    ' UserMemory is Nothing when any block could not be read.
                    TagAndMemory.UserMemory = GetUserMemory(bUserMemory)
                    TagReport.Add(TagAndMemory)

                Next

                ' Scanning is switched back on after the report, so a tag left in range is
                ' inventoried and reported again on each following pass.
                mAutoScanEvent.Set()
                mAutoScanning = True
                RaiseEvent RFIDTagsRead(Me, TagReport)

                'We might get multiple tags in that rack 
                'Perhaps, for automation speed, we should just send the event and not stop scanning

            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reads blocks 0 to 27 of the tag whose UID is pTagID, 4 bytes each, into a 112-byte buffer,
    ''' addressed so that other tags in the field don't answer. It returns Nothing if any block
    ''' still fails after 5 attempts or if an exception occurs.
    ''' </summary>
    Private Function GetUserMemory(ByVal pTagID() As Byte) As Byte()
        Dim bResult() As Byte = Nothing
        Dim UserMemory() As Byte = Nothing
        ' 28 blocks × 4 bytes = 112 bytes, indexes 0 to 111.
        UserMemory = New Byte(111) {} 'Empty array that is filled up with user memory

        Dim ULUserMemory() As Byte = Nothing

        Dim bCRCError As Boolean = False
        Dim bResultRead As Boolean = False
        Try
            Dim TryCount As Int16 = 0
            Dim BlockNumberRead As Integer = 0
            SyncLock mReaderLock
                Do
                    ' TryCount is reset after each successful block, so every block gets its own 5
                    ' attempts.
                    Do While (TryCount < 5) And (Not bResultRead)
                        bResultRead = S002Comm.ISOReadSingleBlock(BitConverter.ToUInt64(pTagID, 0), CByte(BlockNumberRead), ULUserMemory, CByte(4))

                        If bResultRead Then
                            'Start with Result true the first pass
                            'Next block number
                            TryCount = 0
                            Exit Do
                        Else
                            'Error, retry reading this block
                            TryCount += CType(1, Int16)
                        End If
                    Loop

                    If Not bResultRead Then
                        'Error reading user memory
                        bCRCError = True
                        Exit Do
                    Else
                        'Read successfully. Shift the data to the proper location. 
                        bResultRead = False
                        ' If a read reports success but returns no data, that block's 4 bytes stay
                        ' zero.
                        If Not (ULUserMemory Is Nothing) Then
                            UserMemory(BlockNumberRead * 4) = ULUserMemory(0)
                            UserMemory((BlockNumberRead * 4) + 1) = ULUserMemory(1)
                            UserMemory((BlockNumberRead * 4) + 2) = ULUserMemory(2)
                            UserMemory((BlockNumberRead * 4) + 3) = ULUserMemory(3)
                            ULUserMemory = Nothing
                        End If
                    End If

                    BlockNumberRead += 1
                Loop While (BlockNumberRead <= 27)
            End SyncLock

            If (Not (UserMemory Is Nothing) And (Not bCRCError)) Then
                bResult = UserMemory
            End If
        Catch ex As Exception
        End Try
        Return bResult
    End Function

    Private Sub UpdateReaderInformationThreadEntry()
        Dim bInfoResult As Boolean
        SyncLock mReaderLock
            bInfoResult = mS002.UpdateReaderInfo
        End SyncLock
        If Not bInfoResult Then
            RaiseEvent StatusChange(Me, ReaderTask.Errored)
            mIsConnected = False
        Else
            RaiseEvent ReaderInformationChange(Me, mS002.ReaderIdentification)
        End If
    End Sub

    ''' <summary>
    ''' Uses its own S002Comm instance, separate from the controller's. Any exception yields False.
    ''' </summary>
    Public Shared Function DetectReader(ByVal ComPort As String, Optional ByVal BaudRate As Integer = 38400) As Boolean
        Dim Result As Boolean = False

        Dim s002 As S002Comm = New S002Comm
        Try

            s002.Connect(ComPort, BaudRate)

            If s002.IsConnected Then
                If s002.UpdateReaderInfo Then
                    Result = True
                Else
                    Result = False
                End If
            Else
                Result = False
            End If

            s002.Disconnect()
            s002 = Nothing
        Catch ex As Exception
            Result = False
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' This runs on the calling thread and does not go through the command queue. TagData must hold
    ''' at least 112 bytes, because exactly 28 blocks of 4 bytes are always written.
    ''' </summary>
    Public Function WriteTag(ByVal TID As ULong, ByVal BlockNumber As Integer, ByVal TagData() As Byte, ByVal WriteOptionFlag As Boolean) As Boolean


        'Pass in the block number, but break it up into page numbers  - yes, use 4 byte blocks
        'Pass in the tag data and option flag.
        Dim Result As Boolean = False
        Dim bBlockResult As Boolean = False
        Dim bData() As Byte = New Byte(3) {}
        Dim PageCount As Integer

        Dim TestVal As Int16 = 0

       
        PageCount = 0
        SyncLock mReaderLock

            For Index As Integer = 0 To 27
                For ByteN As Integer = 0 To 3
                    bData(ByteN) = TagData((Index * 4) + ByteN)
                Next

                bBlockResult = False
                ' Pages run from BlockNumber to BlockNumber + 27. For example, BlockNumber 0
                ' writes pages 0 to 27, while a BlockNumber above 228 makes CByte throw an
                ' OverflowException that is not caught here.
                PageCount = BlockNumber + Index

                'Write a single block
                TestVal = 0
                Do While (Not bBlockResult And TestVal < 5)
                    bBlockResult = S002Comm.ISOWriteSingleBlock(TID, CByte(PageCount), bData, CByte(4), WriteOptionFlag)

                    'The second line of code is a failed attempt at debounce
                    If CType(bBlockResult, Boolean) = True Then
                        Exit Do
                    Else
                        ' After a failed write the RF field is cycled off and on before the next
                        ' attempt, with at most 5 attempts per block.
                        S002Comm.TurnRFOff()
                        S002Comm.TurnRFOn(False)
                        TestVal += CType(1, Int16)
                    End If
                Loop

                If Not bBlockResult Then
                    'We failed to write the block
                    Result = False
                    ' The method stops at the first block that fails. Blocks already written stay
                    ' written, and True is returned only if all 28 succeed.
                    Return Result
                Else
                    'We succeeded
                    Result = True
                End If


            Next
        End SyncLock


        Return Result

    End Function

#End Region

    Public Class ThreadTask
        Public StartBlock As Byte
        Public NumBlocks As Byte
        Public DataToWrite As Byte()
        Public WriteOptionFlag As Boolean
        Public BlockSize As Byte
        Public Task As ReaderTask
        Public UID() As Byte = Nothing

        Public Sub New()
            Task = ReaderTask.Idle
        End Sub

        Public Sub New(ByVal Task As ReaderTask)
            Me.Task = Task
        End Sub

    End Class

    Public Class ISOTagReport
        Public mTID As ULong
        Public mUserMemory As Byte()

        Public Sub New()
        End Sub

        Public Property TID() As ULong
            Get
                Return mTID
            End Get
            Set(ByVal value As ULong)
                mTID = value
            End Set
        End Property

        Public Property UserMemory() As Byte()
            Get
                Return mUserMemory
            End Get
            Set(ByVal value As Byte())
                mUserMemory = value
            End Set
        End Property

    End Class

    Enum ControlCommands
        AutoScanStart
        AutoScanStop
        ReadTagData
        WriteTagData
        GetReaderStatus
    End Enum

    Public Enum ReaderTask As Byte
        Idle
        Initializing
        C270Inventory
        ISOInventory
        C270AutoInventory
        AutoInventory
        SetOutput
        GetIO
        GetReaderStatus
        AutoScanning
        Stopped = 254
        Errored = 255
    End Enum

End Class

Public Class ListViewColumnSorter 
    Implements IComparer

    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        ColumnToSort = 0
        OrderOfSort = SortOrder.None
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare

        Dim listviewX, listviewY As ListViewItem
        Dim CompareResult As Integer
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)

        ' Cells are compared as case-insensitive text, so numbers sort by character, and "10"
        ' comes before "9". SortColumn must be a valid subitem index in both items.
        CompareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)

        If (OrderOfSort = SortOrder.Ascending) Then
            Return CompareResult
        ElseIf (OrderOfSort = SortOrder.Descending) Then
            Return (-CompareResult)
        Else
            ' With SortOrder.None every pair compares equal.
            Return 0
        End If

    End Function

    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
