' Sends framed commands to a reader over a byte stream, reassembles the replies, and defines the
' frame format itself. StxE2 owns the connection: TxCommand serialises a copy of a frame with
' GetFrameBytes and sends it. Meanwhile the DataRx handler appends incoming bytes to a hold buffer
' and calls StxE2Frame.TryParse repeatedly, and each call consumes one whole frame from the front
' of that buffer. Each parsed frame is stored in a shared RxPayloadEvent whose ManualResetEvent
' wakes RxResponse. TxCommand resets that event first, so a command must be sent before RxResponse
' can wait for its reply. StxE2Frame holds a header type, an optional address, a frame id and data
' as a list of byte chunks, and its four header types differ in their address and CRC fields.
Imports RenleTro.Communications
Imports RenleTro.Utility

Public Class StxE2
    ''' <summary>
    ''' Stays referenced after Disconnect, so IsConnected then reports the connector's own state.
    ''' </summary>
    Private mRdrCom As ByteStreamIO
    ''' <summary>
    ''' Received bytes that do not yet form a complete frame; they are prefixed to the next received
    ''' block.
    ''' </summary>
    Private mRxDataHoldBuffer() As Byte = {}

    ''' <summary>
    ''' Hands a received frame from the receive handler to a waiting RxResponse. Only the latest
    ''' frame is kept, so frames parsed before the wait returns overwrite one another.
    ''' </summary>
    Class RxPayloadEvent
        Public [Event] As New System.Threading.ManualResetEvent(False)
        Public RxFrame As StxE2Frame = Nothing
        Public Sub [Set](RxFrame As StxE2Frame)
            Me.RxFrame = RxFrame
            [Event].Set()
        End Sub
    End Class
    Private mRxEvent As New RxPayloadEvent()

    Public ReadOnly Property IsConnected() As Boolean
        Get
            If mRdrCom Is Nothing Then Return False
            Return mRdrCom.IsConnected
        End Get
    End Property

    ''' <summary>
    ''' Clears leftover partial data and subscribes to DataRx before connecting. It does not detach
    ''' an earlier connector; ConnectEthernet and ConnectSerial call Disconnect first for that.
    ''' </summary>
    Public Sub Connect(Connector As ByteStreamIO)
        mRxDataHoldBuffer = {}
        mRdrCom = Connector
        AddHandler mRdrCom.DataRx, AddressOf mRdrCom_DataRx
        If Not mRdrCom.IsConnected Then
            mRdrCom.Connect()
        End If
    End Sub

    Public Sub ConnectEthernet(IPAddress As String, Optional Port As Integer = 4000)
        Disconnect()
        Dim ReaderCom As New EthernetConnection(IPAddress, Port)
        Connect(ReaderCom)
    End Sub

    Public Sub ConnectSerial(ComPort As String, Optional BaudRate As Integer = 115200, _
                             Optional Parity As IO.Ports.Parity = IO.Ports.Parity.None, Optional DataBits As Integer = 8, _
                             Optional StopBits As IO.Ports.StopBits = IO.Ports.StopBits.One)
        Disconnect()
        Dim ReaderCom As New SerialConnection(ComPort, BaudRate, Parity, DataBits, StopBits)
        Connect(ReaderCom)
    End Sub

    ''' <summary>
    ''' Detaches the handler before closing, so no further bytes reach the hold buffer. Does nothing
    ''' when no connector was ever set.
    ''' </summary>
    Public Sub Disconnect()
        If mRdrCom IsNot Nothing Then
            RemoveHandler mRdrCom.DataRx, AddressOf mRdrCom_DataRx
            If mRdrCom.IsConnected Then
                mRdrCom.Disconnect()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resetting the event before sending makes a later RxResponse wait for data received after
    ''' this call instead of returning the previous reply. Any exception, including calling before
    ''' Connect, ends in False.
    ''' </summary>
    Public Function TxCommand(Frame As StxE2Frame) As Boolean
        Try
            mRxEvent.Event.Reset()
            ' The copy gets its own chunk list but holds the same chunk arrays as the caller's
            ' frame.
            Dim FrameCopy = New StxE2Frame(Frame)
            DebugPrintFrame("Tx", FrameCopy)
            Dim BytesToSend = FrameCopy.GetFrameBytes
            Return mRdrCom.Send(BytesToSend, BytesToSend.Length)
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Waits up to Timeout milliseconds, where -1 means no limit, and returns Nothing on timeout.
    ''' Because the event stays set, repeated calls return the same frame until the next TxCommand
    ''' resets it.
    ''' </summary>
    Public Function RxResponse(Optional Timeout As Integer = -1) As StxE2Frame
        If mRxEvent.Event.WaitOne(Timeout, False) Then
            Return mRxEvent.RxFrame
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Each TryParse call does one of three things: it removes one frame from the front of
    ''' BufferedData, empties it when the first byte is no known header, or leaves it untouched when
    ''' the frame is still incomplete. The loop stops at the first Nothing, and whatever remains is
    ''' held for the next block.
    ''' </summary>
    Private Sub mRdrCom_DataRx(RdrCom As ByteStreamIO, Data() As Byte, Count As Integer)
        Dim BufferedData() As Byte = ArrayEx.Concat(mRxDataHoldBuffer, mRxDataHoldBuffer.Length, Data, Count)
        Do While BufferedData.Length > 0
            Dim RxFrame As StxE2Frame = StxE2Frame.TryParse(BufferedData)
            If RxFrame Is Nothing Then Exit Do
            DebugPrintFrame("Rx", RxFrame)
            mRxEvent.Set(RxFrame)
        Loop
        mRxDataHoldBuffer = BufferedData
    End Sub

    ''' <summary>
    ''' Has no body, so frames passed here are not printed anywhere.
    ''' </summary>
    Private Shared Sub DebugPrintFrame(Label As String, Frame As StxE2Frame)
    End Sub

End Class

''' <summary>
''' Standard/Simplified frame - Payload is Id + Data, not calculations (LRC, BCC, CRC) are done automatically.
''' </summary>
''' <remarks></remarks>
Public Class StxE2Frame
    ''' <summary>
    ''' The values are the header bytes themselves, 02h, 06h, 0Eh and 1Eh. Parse checks the first
    ''' byte with Enum.IsDefined, so only these four can start a frame.
    ''' </summary>
    Public Enum StxE2FrameType As Byte
        STANDARD = 2
        NOTSECURED = 6
        NOTADDRESSED = 14
        FASTMODE = 30
    End Enum

    Protected mHeader As Byte
    Protected mAdrs As Byte = 0
    Protected mFrameId As Byte = 0
    Protected mIsVariableLength As Boolean = False
    ''' <summary>
    ''' Parse fills this with one chunk for a fixed-length frame and with one chunk per
    ''' length-prefixed block for a variable-length frame.
    ''' </summary>
    Protected mData As New List(Of Byte())

    Public Sub New()
    End Sub

    Public Sub New(Header As Byte)
        mHeader = Header
    End Sub

    ''' <summary>
    ''' Copy constructor: it creates a new chunk list, but the chunk arrays are the same objects as
    ''' in Frame.
    ''' </summary>
    Public Sub New(Frame As StxE2Frame)
        mHeader = Frame.Header
        mAdrs = Frame.Adrs
        mFrameId = Frame.FrameId
        mIsVariableLength = Frame.IsVariableLength
        SetData(Frame.Data)
    End Sub

    Const MIN_FRAME_STANDARD_LENGTH As Integer = 6         ' <Header><Adrs><Frame Id><Len><CRC8-1>...[Data]<CRC8-2>
    Const MIN_FRAME_NOTSECURED_LENGTH As Integer = 4       ' <Header><Adrs><Frame Id><Len>...[Data]
    Const MIN_FRAME_NOTADDRESSED_LENGTH As Integer = 5     ' <Header><Frame Id><Len><CRC8-1>...[Data]<CRC8-2>
    Const MIN_FRAME_FASTMODE_LENGTH As Integer = 3         ' <Header><FrameId><Len>...[Data]
    ''' <summary>
    ''' Counts every non-data byte, including the two CRC bytes of STANDARD and NOTADDRESSED frames,
    ''' which is why it differs from HeaderLength. Unknown types give 0.
    ''' </summary>
    Public ReadOnly Property MinimumFrameLength() As Integer
        Get
            Select Case FrameType
                Case StxE2FrameType.STANDARD
                    Return MIN_FRAME_STANDARD_LENGTH
                Case StxE2FrameType.NOTSECURED
                    Return MIN_FRAME_NOTSECURED_LENGTH
                Case StxE2FrameType.NOTADDRESSED
                    Return MIN_FRAME_NOTADDRESSED_LENGTH
                Case StxE2FrameType.FASTMODE
                    Return MIN_FRAME_FASTMODE_LENGTH
                Case Else
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The number of bytes before the data, and so the index where GetFrameBytes starts writing
    ''' data. Unknown headers give 0.
    ''' </summary>
    Public ReadOnly Property HeaderLength() As Integer
        Get
            Select Case mHeader
                Case StxE2FrameType.STANDARD
                    Return 4      ' Header, Adrs, FrameId, Len
                Case StxE2FrameType.NOTSECURED
                    Return 4      ' Header, Adrs, FrameId, Len
                Case StxE2FrameType.NOTADDRESSED
                    Return 3      ' Header, FrameId, Len
                Case StxE2FrameType.FASTMODE
                    Return 3      ' Header, FrameId, Len
                Case Else
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' FrameType and Header read and write the same byte; FrameType only types it as the enum.
    ''' </summary>
    Public Property FrameType() As StxE2FrameType
        Get
            Return mHeader
        End Get
        Set(value As StxE2FrameType)
            mHeader = value
        End Set
    End Property

    Public Property Header() As Byte
        Get
            Return mHeader
        End Get
        Set(value As Byte)
            mHeader = value
        End Set
    End Property

    Public Property Adrs() As Byte
        Get
            Return mAdrs
        End Get
        Set(value As Byte)
            mAdrs = value
        End Set
    End Property

    Public Property FrameId() As Byte
        Get
            Return mFrameId
        End Get
        Set(value As Byte)
            mFrameId = value
        End Set
    End Property

    Public Property IsVariableLength() As Boolean
        Get
            Return mIsVariableLength
        End Get
        Set(value As Boolean)
            mIsVariableLength = value
        End Set
    End Property

    Public ReadOnly Property Data() As List(Of Byte())
        Get
            Return mData
        End Get
    End Property

    ''' <summary>
    ''' Sums the chunk sizes, adding one per chunk for its length prefix in variable-length frames.
    ''' Chunks of 2 and 3 bytes give 5 when fixed or 7 when variable. The sum is returned as a Byte
    ''' because it is written into the single Len field.
    ''' </summary>
    Public ReadOnly Property DataLen() As Byte
        Get
            Dim Len As Integer = 0
            If mData IsNot Nothing Then
                For Each Chunk In mData
                    If mIsVariableLength Then
                        Len += Chunk.Length + 1
                    Else
                        Len += Chunk.Length
                    End If
                Next
            End If
            Return Len
        End Get
    End Property

    ''' <summary>
    ''' For a variable-length FASTMODE frame with chunks of 2 and 3 bytes, the length is 3 + 7 + 1 =
    ''' 11: 1Eh, id, FFh, 02h plus 2 bytes, 03h plus 3 bytes, then the FFh terminator. A fixed
    ''' STANDARD frame with 4 data bytes gives 6 + 4 = 10, CRC included.
    ''' </summary>
    Public ReadOnly Property FrameLength() As Integer
        Get
            If mIsVariableLength Then
                ' Frame header without the data length (standard, not-addressed), frame data plus 1 more for the end-of-data marker
                Return MinimumFrameLength + DataLen + 1
            End If
            ' Frame header without the data length (length = data length), frame data
            Return MinimumFrameLength + DataLen
        End Get
    End Property

    ''' <summary>
    ''' Every SetData overload replaces the whole chunk list. This one stores the given array itself
    ''' as the only chunk.
    ''' </summary>
    Public Sub SetData(Data() As Byte)
        mData = New List(Of Byte())
        mData.Add(Data)
    End Sub

    Public Sub SetData(Data As List(Of Byte()))
        mData = New List(Of Byte())
        mData.AddRange(Data)
    End Sub

    ''' <summary>
    ''' Copies the first Length bytes into a new single chunk; a Length of 0 gives an empty chunk.
    ''' </summary>
    Public Sub SetData(Data() As Byte, Length As Integer)
        Dim newData(Length - 1) As Byte
        Array.Copy(Data, newData, Length)
        SetData(newData)
    End Sub

    ''' <summary>
    ''' Copies Length bytes from Index into a new chunk, which lets Parse take the data out of a
    ''' receive buffer that it later replaces.
    ''' </summary>
    Public Sub SetData(Data() As Byte, Index As Integer, Length As Integer)
        Dim newData(Length - 1) As Byte
        Array.Copy(Data, Index, newData, 0, Length)
        SetData(newData)
    End Sub

    ''' <summary>
    ''' Gives the caller a new list holding the same chunk arrays. Changes to the list do not touch
    ''' this frame, but changes inside a chunk do.
    ''' </summary>
    Public Sub GetData(ByRef Bytes As List(Of Byte()))
        Bytes = New List(Of Byte())
        Bytes.AddRange(mData)
    End Sub

    ''' <summary>
    ''' Builds the wire bytes in order: the header, then the address for STANDARD and NOTSECURED,
    ''' the frame id, and Len (FFh when variable, otherwise DataLen). Next come the chunks, each
    ''' with a length prefix when variable, and an FFh terminator when variable. Sizing by
    ''' FrameLength leaves the last two bytes free for the CRC of STANDARD and NOTADDRESSED frames.
    ''' </summary>
    Public Function GetFrameBytes() As Byte()
        Dim Bytes() As Byte
        Dim Index As Integer = 0
        ReDim Bytes(FrameLength - 1)

        ' Header
        Bytes(0) = mHeader
        Select Case Me.FrameType
            Case StxE2FrameType.STANDARD, StxE2FrameType.NOTSECURED
                Bytes(1) = mAdrs
                Bytes(2) = mFrameId
                Bytes(3) = If(mIsVariableLength, CByte(255), Me.DataLen)
                Index = HeaderLength
                For Each Chunk In mData
                    If mIsVariableLength Then
                        Bytes(Index) = CByte(Chunk.Length)
                        Index += 1
                    End If
                    Array.Copy(Chunk, 0, Bytes, Index, Chunk.Length)
                    Index += Chunk.Length
                Next
                If mIsVariableLength Then Bytes(Index) = 255
                If FrameType = StxE2FrameType.STANDARD Then
                    ' The CRC covers index 1 up to the byte before the two CRC bytes, so the
                    ' header is excluded. In a 10-byte frame it covers indices 1 to 7 and is
                    ' written into 8 and 9.
                    ArrayEx.PutInReverse(BitConverter.GetBytes(CalcCRC(Bytes, 1, Bytes.Length - 3)), Bytes, Bytes.Length - 2)
                End If

            Case StxE2FrameType.FASTMODE, StxE2FrameType.NOTADDRESSED
                Bytes(1) = mFrameId
                Bytes(2) = If(mIsVariableLength, CByte(255), Me.DataLen)
                Index = HeaderLength
                For Each Chunk In mData
                    If mIsVariableLength Then
                        Bytes(Index) = CByte(Chunk.Length)
                        Index += 1
                    End If
                    Array.Copy(Chunk, 0, Bytes, Index, Chunk.Length)
                    Index += Chunk.Length
                Next
                If mIsVariableLength Then Bytes(Index) = 255
                If FrameType = StxE2FrameType.NOTADDRESSED Then
                    ArrayEx.PutInReverse(BitConverter.GetBytes(CalcCRC(Bytes, 1, Bytes.Length - 3)), Bytes, Bytes.Length - 2)
                End If
        End Select

        Return Bytes

    End Function

    ''' <summary>
    ''' Shows header, address (except for the two unaddressed types), frame id and DataLen in hex.
    ''' With several chunks each is followed by "; ", while a single chunk gets no separator.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim CmdStr As String = Nothing
        Select Case mHeader
            Case StxE2FrameType.STANDARD, StxE2FrameType.NOTSECURED
                CmdStr = String.Format("{0:X2}h, {1:X2}h {2:X2}h, {3:X2}h : ", Me.Header, Me.Adrs, Me.FrameId, Me.DataLen)
            Case StxE2FrameType.NOTADDRESSED, StxE2FrameType.FASTMODE
                CmdStr = String.Format("{0:X2}h, {1:X2}h {2:X2}h : ", Me.Header, Me.FrameId, Me.DataLen)
            Case Else
                CmdStr = String.Format("{0:X2}h, {1:X2}h {2:X2}h, {3:X2}h : ", Me.Header, Me.Adrs, Me.FrameId, Me.DataLen)
        End Select

        If (Me.Data IsNot Nothing) Then
            If (Me.Data.Count > 1) Then
                For Each Bytes In Me.Data
                    CmdStr &= ArrayEx.AsString(Bytes, "X2", " ") & "; "
                Next
            ElseIf Me.Data.Count = 1 Then
                CmdStr &= ArrayEx.AsString(Me.Data.Item(0), "X2", " ")
            End If
        End If
        Return CmdStr
    End Function

    Public Const MAX_STRING_LENGTH As Integer = 100
    Public Shared Function CalcCRC(Bytes() As Byte) As UInt16
        Return CalcCRC(Bytes, 0, Bytes.Length)
    End Function
    Public Shared Function CalcCRC(Bytes() As Byte, Count As Integer) As UInt16
        Return CalcCRC(Bytes, 0, Count)
    End Function
    ''' <summary>
    ''' Bit-by-bit reflected CRC-16 with polynomial 8408h, start value 0 and no final XOR. Each byte
    ''' is XORed into the low bits and shifted out LSB first. For the single byte 01h, the first
    ''' shift carries out and gives 8408h, and three plain shifts give 1081h. A carry then gives
    ''' 0840h xor 8408h = 8C48h, and three more shifts give 1189h. The value never exceeds FFFFh.
    ''' </summary>
    Public Shared Function CalcCRC(Bytes() As Byte, Offset As Integer, Count As Integer) As UInt16
        Dim CRC As Integer = 0
        For I As Integer = Offset To Offset + Count - 1
            CRC = CRC Xor Bytes(I)
            For J As Integer = 0 To 7
                Dim CarryOut As Boolean = CBool(CRC And 1)
                CRC >>= 1
                If CarryOut Then
                    CRC = CRC Xor &H8408
                End If
            Next
        Next
        Return CRC
    End Function

    ''' <summary>
    ''' Turns any exception from Parse into Nothing, and Bytes then keeps its previous contents.
    ''' </summary>
    Public Shared Function TryParse(ByRef Bytes() As Byte) As StxE2Frame
        Try
            Return Parse(Bytes)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes one frame from the front of Bytes and, on success, replaces Bytes with only the bytes
    ''' after it, so callers can loop until Nothing. When more data is needed it returns Nothing and
    ''' leaves Bytes unchanged.
    ''' </summary>
    Public Shared Function Parse(ByRef Bytes() As Byte) As StxE2Frame
        If Bytes Is Nothing OrElse Bytes.Length = 0 Then Return Nothing

        ' Use the Header type to determine the frame length
        If Not [Enum].IsDefined(GetType(StxE2FrameType), Bytes(0)) Then
            Bytes = {}
            Return Nothing
        End If
        Dim Frame As New StxE2Frame(Bytes(0))
        If Bytes.Length < Frame.MinimumFrameLength Then Return Nothing      ' Not enought data

        Dim Index As Integer = 1
        Select Case Frame.FrameType
            Case StxE2FrameType.STANDARD, StxE2FrameType.NOTSECURED
                Frame.Adrs = Bytes(Index) : Index += 1          ' Get 'Adrs'
            Case StxE2FrameType.NOTADDRESSED
                ' No Adrs field
            Case StxE2FrameType.FASTMODE
                ' No Adrs field
            Case Else
                ' Unknown Header type
        End Select

        ' Frame Id and DataLength(Len)
        Frame.FrameId = Bytes(Index) : Index += 1
        ' A Len of 255 marks a variable-length frame whose data is a series of length-prefixed
        ' chunks ended by another 255.
        Dim DataLen As Integer = Bytes(Index) : Index += 1      ' Data length (-1 for variable length frames)
        If DataLen = 255 Then
            Frame.IsVariableLength = True
            Dim Offset As Integer = Index
            Dim Len As Integer = 0
            Dim FoundFrameEnd As Boolean = False
            Dim Data As New List(Of Byte())
            ' After the header, the bytes 02h, AAh, BBh, 01h, CCh, FFh yield the chunks {AAh BBh}
            ' and {CCh}, and the FFh ends the data.
            Do While Index <= Bytes.Length - 1
                Len = Bytes(Index)
                If (Len = 255) Then         ' No more variable length data
                    Frame.SetData(Data)
                    FoundFrameEnd = True
                    Exit Do
                End If
                ' A chunk whose bytes have not all arrived leaves Bytes as it was, so after more
                ' data is appended the frame is parsed again from its start.
                If Bytes.Length < Index + 1 + Len Then Return Nothing            ' No have all the data yet
                Dim DataChunk(Len - 1) As Byte
                Array.Copy(Bytes, Index + 1, DataChunk, 0, Len)
                Data.Add(DataChunk)
                Index += Len + 1   ' Go to next data length
            Loop
            If Not FoundFrameEnd Then Return Nothing                            ' No have all the data yet
            ' The terminator can arrive before the trailing CRC bytes, so the full frame length is
            ' checked as well.
            If Bytes.Length < Frame.FrameLength Then Return Nothing              ' No have all the data yet
        Else                                                                    ' Fixed length Data
            Frame.IsVariableLength = False
            ' MinimumFrameLength includes any CRC bytes, so this demands the complete frame. A
            ' STANDARD frame with a Len of 4 needs at least 10 bytes.
            If DataLen > Bytes.Length - Frame.MinimumFrameLength Then Return Nothing            ' No have all the data yet
            Frame.SetData(Bytes, Index, DataLen)
        End If

        ' Bytes past this frame belong to the next one and become the new buffer, which the
        ' receive loop in StxE2 then parses.
        Dim ExtraBytes As Integer = Bytes.Length - Frame.FrameLength
        ' Check for extra bytes (next frame information)
        If ExtraBytes > 0 Then
            Dim ExtraData(ExtraBytes - 1) As Byte
            Array.Copy(Bytes, Frame.FrameLength, ExtraData, 0, ExtraBytes)
            Bytes = ExtraData
        Else
            Bytes = {}
        End If

        ' Return valid frame
        Return Frame

    End Function

End Class
