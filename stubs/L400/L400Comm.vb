' A stand-in for L400Comm, the maker's driver for the L400 reader (RenleTro.RFID.TagSys.L400). The driver and its
' wire protocol are not in the code, so this is a plain reader working on the RFID field folder (environment variable
' ARMORY_RFID_FIELD): a tag in front of the reader is a file named by its 16-hex-digit UID, holding its user memory in
' 4-byte blocks. Only the members Armory calls. Each function returns whether the call succeeded and hands state back
' ByRef (RFID.L400.vb reads them so); LastStatusCode is negative when there is no link to the reader.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class L400Comm
    Private Const BLOCK_SIZE As Integer = 4

    Private mField As String = Nothing
    Private mAddress As String = ""
    Private mRFOn As Boolean = False
    Private mReading As Boolean = False
    Private mLCDMode As LCDMode
    Private mLCDText(1) As String
    Private mPatterns As New List(Of MuxPattern)
    Private mRFConfig As RFConfiguration
    Private mEventMask As TagEventMask
    Private mReadMode As ReadModeMask
    Private mParams As New Dictionary(Of String, Integer)
    Private mInfo As SystemInformation
    Private mStatus As StatusCodes = StatusCodes.NotConnected
    Private mStatusMessage As String = ""
    Private mLock As New Object()

    ''' <summary>
    ''' The link stands when the RFID field folder exists; the address is kept for the messages.
    ''' </summary>
    Public Function ConnectEthernet(ByVal IPAddress As String, ByVal Port As Integer) As Boolean
        Return Connect(IPAddress & ":" & Port)
    End Function

    Public Function ConnectSerial(ByVal PortName As String, ByVal BaudRate As Integer) As Boolean
        Return Connect(PortName & " at " & BaudRate)
    End Function

    Private Function Connect(ByVal Address As String) As Boolean
        Dim field As String = Environment.GetEnvironmentVariable("ARMORY_RFID_FIELD")
        mAddress = Address
        If String.IsNullOrEmpty(field) OrElse Not Directory.Exists(field) Then
            mField = Nothing
            Return Done(StatusCodes.NotConnected, "No reader answers at " & Address)
        End If
        mField = field
        mInfo = New SystemInformation()
        Return Done(StatusCodes.NewSuccess)
    End Function

    Public Sub Disconnect()
        mField = Nothing
        Done(StatusCodes.NotConnected, "Disconnected")
    End Sub

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mField IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property LastStatusCode() As StatusCodes
        Get
            Return mStatus
        End Get
    End Property

    Public ReadOnly Property LastStatusMessage() As String
        Get
            Return mStatusMessage
        End Get
    End Property

    Public ReadOnly Property ReaderSystemInformation() As SystemInformation
        Get
            Return mInfo
        End Get
    End Property

    Public Function SystemGetInformation(ByRef Info As SystemInformation) As Boolean
        If Not Linked() Then Return False
        Info = mInfo
        Return True
    End Function

    Public Function LCDGetMode(ByRef Mode As LCDMode) As Boolean
        If Not Linked() Then Return False
        Mode = mLCDMode
        Return True
    End Function

    Public Function LCDSetMode(ByVal Mode As LCDMode) As Boolean
        If Not Linked() Then Return False
        mLCDMode = Mode
        Return True
    End Function

    Public Function LCDDisplayMessage(ByVal Line As LCDLine, ByVal Text As String) As Boolean
        If Not Linked() Then Return False
        mLCDText(Line) = Text
        Return True
    End Function

    Public Function ReadIsReading(ByRef IsReading As Boolean) As Boolean
        If Not Linked() Then Return False
        IsReading = mReading
        Return True
    End Function

    Public Function ReadStart() As Boolean
        If Not Linked() Then Return False
        mReading = True
        Return True
    End Function

    Public Function ReadStop() As Boolean
        If Not Linked() Then Return False
        mReading = False
        Return True
    End Function

    Public Function TurnRFOn() As Boolean
        If Not Linked() Then Return False
        mRFOn = True
        Return True
    End Function

    Public Function TurnRFOff() As Boolean
        If Not Linked() Then Return False
        mRFOn = False
        Return True
    End Function

    Public Function RFIsOn(ByRef IsOn As Boolean) As Boolean
        If Not Linked() Then Return False
        IsOn = mRFOn
        Return True
    End Function

    Public Function MuxClearPatterns() As Boolean
        If Not Linked() Then Return False
        mPatterns.Clear()
        Return True
    End Function

    Public Function MuxAddPattern(ByVal Pattern As MuxPattern) As Boolean
        If Not Linked() Then Return False
        mPatterns.Add(Pattern)
        Return True
    End Function

    Public Function RFSetConfig(ByVal Config As RFConfiguration) As Boolean
        If Not Linked() Then Return False
        mRFConfig = New RFConfiguration(Config)
        Return True
    End Function

    Public Function EventSetMask(ByVal Mask As TagEventMask) As Boolean
        If Not Linked() Then Return False
        mEventMask = Mask
        Return True
    End Function

    Public Function ReadSetModeMask(ByVal Mask As ReadModeMask) As Boolean
        If Not Linked() Then Return False
        mReadMode = Mask
        Return True
    End Function

    Public Function TagSetParam(ByVal Type As TagType, ByVal Param As Integer, ByVal Value As Integer) As Boolean
        If Not Linked() Then Return False
        mParams(Type & ":" & Param) = Value
        Return True
    End Function

    ''' <summary>
    ''' Adds a tag event for each tag in the field while the reader is reading with RF on.
    ''' </summary>
    Public Function EventsPoll(ByRef Events As List(Of TagEvent), ByVal Wait As Boolean) As Boolean
        If Not Linked() Then Return False
        If Events Is Nothing Then Events = New List(Of TagEvent)()
        If mRFOn AndAlso mReading Then
            SyncLock mLock
                For Each f As String In TagsInField()
                    Dim e As New TagEvent()
                    e.TagData = UIDBytes(Path.GetFileName(f))
                    e.TagType = TagType.ISO15693
                    e.EventType = TagEventMask.SignalChanged
                    e.TimeStamp = DateTime.Now
                    Events.Add(e)
                Next
            End SyncLock
        End If
        Return True
    End Function

    ''' <summary>
    ''' A single block goes as a 4-byte word, most significant byte first, so it is the block's memory
    ''' reversed (RFID.L400.vb WriteTag and GetUserMemory reverse each block for it).
    ''' </summary>
    Public Function ISO15693ReadSingleBlock(ByVal Block As Integer, ByRef Data() As Byte, ByVal UID() As Byte) As Boolean
        If Not ISO15693ReadMultipleBlocks(Block, 1, Data, UID) Then Return False
        Array.Reverse(Data)
        Return True
    End Function

    ''' <summary>
    ''' Data is handed back as a new array of Count blocks of memory as it stands. UID runs most
    ''' significant byte first, as the tag's hex name; Nothing addresses no tag, which only a single tag
    ''' in the field answers.
    ''' </summary>
    Public Function ISO15693ReadMultipleBlocks(ByVal FirstBlock As Integer, ByVal Count As Integer, ByRef Data() As Byte, ByVal UID() As Byte) As Boolean
        SyncLock mLock
            Dim f As String = TagInRange(UID)
            If f Is Nothing Then Return False
            Dim memory() As Byte = File.ReadAllBytes(f)
            If FirstBlock < 0 OrElse Count < 1 OrElse (FirstBlock + Count) * BLOCK_SIZE > memory.Length Then
                Return Done(StatusCodes.CommandFailed, "Block not available")
            End If
            Data = New Byte(Count * BLOCK_SIZE - 1) {}
            Array.Copy(memory, FirstBlock * BLOCK_SIZE, Data, 0, Data.Length)
            Return True
        End SyncLock
    End Function

    ' The word is stored reversed, as ISO15693ReadSingleBlock hands it back.
    Public Function ISO15693WriteSingleBlock(ByVal Block As Integer, ByVal Data() As Byte, ByVal UID() As Byte) As Boolean
        SyncLock mLock
            Dim f As String = TagInRange(UID)
            If f Is Nothing Then Return False
            Dim memory() As Byte = File.ReadAllBytes(f)
            If Block < 0 OrElse (Block + 1) * BLOCK_SIZE > memory.Length OrElse Data Is Nothing OrElse Data.Length < BLOCK_SIZE Then
                Return Done(StatusCodes.CommandFailed, "Block not available")
            End If
            For i As Integer = 0 To BLOCK_SIZE - 1
                memory(Block * BLOCK_SIZE + i) = Data(BLOCK_SIZE - 1 - i)
            Next
            File.WriteAllBytes(f, memory)
            Return True
        End SyncLock
    End Function

    ' The tag file that answers a command, or Nothing with the status set: the link must stand, RF must be on
    ' and the tag must be in the field.
    Private Function TagInRange(ByVal UID() As Byte) As String
        If Not Linked() Then Return Nothing
        If Not mRFOn Then
            Done(StatusCodes.CommandFailed, "RF is off")
            Return Nothing
        End If
        Dim tags() As String = TagsInField()
        If UID Is Nothing Then
            If tags.Length = 1 Then Return tags(0)
        Else
            Dim name As String = BitConverter.ToString(UID).Replace("-", "")
            For Each f As String In tags
                If String.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
        End If
        Done(StatusCodes.CommandFailed, "No tag answered")
        Return Nothing
    End Function

    Private Function TagsInField() As String()
        Return Directory.GetFiles(mField).Where(Function(f) Regex.IsMatch(Path.GetFileName(f), "^[0-9A-Fa-f]{16}$")).ToArray()
    End Function

    Private Shared Function UIDBytes(ByVal Name As String) As Byte()
        Dim b(7) As Byte
        For i As Integer = 0 To 7
            b(i) = Convert.ToByte(Name.Substring(i * 2, 2), 16)
        Next
        Return b
    End Function

    Private Function Linked() As Boolean
        If mField IsNot Nothing AndAlso Directory.Exists(mField) Then Return Done(StatusCodes.NewSuccess)
        Return Done(StatusCodes.NotConnected, "No link to the reader at " & mAddress)
    End Function

    Private Function Done(ByVal Code As StatusCodes, Optional ByVal Message As String = "") As Boolean
        mStatus = Code
        mStatusMessage = Message
        Return Code = StatusCodes.NewSuccess
    End Function
End Class
