' A stand-in for the S002 RFID reader (the maker's serial reader, which is not here): a program that plays the
' reader at the far end of the serial line. start.sh runs it under socat, which joins its standard input and
' output to a pseudo-terminal whose link is the port the program opens (My.Settings.S002ComPort). It answers the
' StxE2 frames S002Comm sends, working on the RFID field folder (ARMORY_RFID_FIELD, or the first argument): a tag
' in the field is a file named by its 16-hex-digit UID holding its user memory in 4-byte blocks.
Imports System.IO
Imports System.Text
Imports RenleTro.RFID
Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.S002
Imports RenleTro.Utility

Module S002Reader
    Const BLOCK_SIZE As Integer = 4
    ' The reader's identity: family S002 (byte 3 of the SA11 reply), firmware 1.0, type LF10149 (SA96).
    ReadOnly VERSION() As Byte = {1, 0}
    Const READER_TYPE As String = "LF10149"
    ' Reader errors, sent as the reply's frame id.
    Const ERR_RF_OFF As Byte = 136
    Const ERR_UNKNOWN_COMMAND As Byte = 160
    Const ERR_DATA As Byte = 164
    ' SA40 status byte: 0 = a tag answered, 1 = no tag, 2 = collision.
    Const STATUS_NO_TAG As Byte = 1
    Const STATUS_COLLISION As Byte = 2
    ' ISO 15693 error codes of a tag's reply (response flags 1).
    Const ISO_NOT_SUPPORTED As Byte = &H1
    Const ISO_BLOCK_NOT_AVAILABLE As Byte = &H10

    Private Field As String
    Private RFOn As Boolean = False
    Private Timings() As Byte = {0, 0}

    Sub Main(ByVal Args() As String)
        Field = If(Args.Length > 0, Args(0), Environment.GetEnvironmentVariable("ARMORY_RFID_FIELD"))
        Dim Input As Stream = Console.OpenStandardInput()
        Dim Output As Stream = Console.OpenStandardOutput()
        Dim Held() As Byte = {}
        Dim Chunk(1023) As Byte
        Console.Error.WriteLine("S002 reader ready, RFID field " & Field)
        Do
            Dim Count As Integer = Input.Read(Chunk, 0, Chunk.Length)
            If Count <= 0 Then Exit Do
            Held = ArrayEx.Concat(Held, Held.Length, Chunk, Count)
            Do
                Dim Before() As Byte = Held
                Dim Cmd As StxE2Frame = StxE2Frame.TryParse(Held)
                If Cmd Is Nothing Then Exit Do
                ' A NOTADDRESSED frame ends in the CRC of all bytes after the header, high byte first;
                ' a frame whose CRC does not match is not answered.
                Dim Length As Integer = Before.Length - Held.Length
                If Cmd.FrameType <> StxE2Frame.StxE2FrameType.NOTADDRESSED OrElse
                   StxE2Frame.CalcCRC(Before, 1, Length - 3) <> (CInt(Before(Length - 2)) << 8 Or Before(Length - 1)) Then Continue Do
                Dim Reply() As Byte
                Try
                    Reply = Answer(Cmd)
                Catch ex As Exception
                    Console.Error.WriteLine("S002Reader: " & ex.Message)
                    Reply = Frame(ERR_DATA, {})
                End Try
                Output.Write(Reply, 0, Reply.Length)
                Output.Flush()
            Loop
        Loop
    End Sub

    Private Function Answer(ByVal Cmd As StxE2Frame) As Byte()
        Dim Data() As Byte = If(Cmd.Data.Count > 0, Cmd.Data(0), New Byte() {})
        Select Case CType(Cmd.FrameId, CommandId)
            Case CommandId.SA11
                Return Frame(Cmd.FrameId, {0, 0, 0, S00xReader.S002})
            Case CommandId.SA96
                Return Frame(Cmd.FrameId, VERSION.Concat(Encoding.ASCII.GetBytes(READER_TYPE)).ToArray())
            Case CommandId.SA12, CommandId.SA13
                RFOn = (Cmd.FrameId = CommandId.SA12)
                Return Frame(Cmd.FrameId, {})
            Case CommandId.SA0
                ' CAuto detects the chip family of the tags in the field (none: an empty reply); any
                ' other type becomes the active one.
                If Data.Length <> 1 Then Return Frame(ERR_DATA, {})
                If Data(0) <> TagType.CAuto Then Return Frame(Cmd.FrameId, Data)
                If RFOn AndAlso TagFiles().Count > 0 Then Return Frame(Cmd.FrameId, {TagType.ISO15693})
                Return Frame(Cmd.FrameId, {})
            Case CommandId.SA42
                ' No data reads the write timings, two bytes set them.
                If Data.Length = 2 Then Timings = Data
                Return Frame(Cmd.FrameId, If(Data.Length = 0, Timings, New Byte() {}))
            Case CommandId.SA40
                If Not RFOn Then Return Frame(ERR_RF_OFF, {})
                If Data.Length < 3 Then Return Frame(ERR_DATA, {})
                Return ISOCommand(Data)
        End Select
        Return Frame(ERR_UNKNOWN_COMMAND, {})
    End Function

    ''' <summary>
    ''' An SA40 request: request type, ISO flags, ISO command, then the ISO command's data (UID, when
    ''' addressed, least significant byte first).
    ''' </summary>
    Private Function ISOCommand(ByVal Req() As Byte) As Byte()
        Dim Flags As ISO15693.RequestFlags = Req(1)
        Dim IsoCmd As ISO15693.CommandId = Req(2)
        Dim Tags As List(Of String) = TagFiles()
        If IsoCmd = ISO15693.CommandId.Inventory Then
            ' One item per tag: status, response flags, DSFID, UID.
            Dim Items As New List(Of Byte())
            For Each Tag In Tags
                Items.Add(New Byte() {0, 0, 0}.Concat(BitConverter.GetBytes(TagUID(Tag))).ToArray())
            Next
            Return Frame(CommandId.SA40, Items, True)
        End If

        Dim Pos As Integer = 3
        Dim Target As String
        If (Flags And ISO15693.RequestFlags.Address) <> 0 Then
            Dim UID As UInt64 = BitConverter.ToUInt64(Req, Pos)
            Pos += 8
            Target = Tags.FirstOrDefault(Function(T) TagUID(T) = UID)
            If Target Is Nothing Then Return Frame(CommandId.SA40, {STATUS_NO_TAG})
        ElseIf Tags.Count = 1 Then
            Target = Tags(0)
        Else
            Return Frame(CommandId.SA40, {If(Tags.Count = 0, STATUS_NO_TAG, STATUS_COLLISION)})
        End If

        Dim Memory() As Byte = File.ReadAllBytes(Target)
        Dim First As Integer = Req(Pos)
        Dim Count As Integer = 1
        Select Case IsoCmd
            Case ISO15693.CommandId.ReadMultipleBlocks
                Count = Req(Pos + 1) + 1
            Case ISO15693.CommandId.ReadSingleBlock, ISO15693.CommandId.WriteSingleBlock
            Case Else
                Return Frame(CommandId.SA40, {0, 1, ISO_NOT_SUPPORTED})
        End Select
        If (First + Count) * BLOCK_SIZE > Memory.Length Then Return Frame(CommandId.SA40, {0, 1, ISO_BLOCK_NOT_AVAILABLE})

        If IsoCmd = ISO15693.CommandId.WriteSingleBlock Then
            Using S As New FileStream(Target, FileMode.Open, FileAccess.Write)
                S.Position = First * BLOCK_SIZE
                S.Write(Req, Pos + 1, BLOCK_SIZE)
            End Using
            Return Frame(CommandId.SA40, {0, 0})
        End If
        Return Frame(CommandId.SA40, New Byte() {0, 0}.Concat(Memory.Skip(First * BLOCK_SIZE).Take(Count * BLOCK_SIZE)).ToArray())
    End Function

    ''' <summary>The tag files in the field: files named by 16 hex digits, in name order.</summary>
    Private Function TagFiles() As List(Of String)
        If String.IsNullOrEmpty(Field) OrElse Not Directory.Exists(Field) Then Return New List(Of String)
        Return Directory.GetFiles(Field).Where(Function(F) Text.RegularExpressions.Regex.IsMatch(Path.GetFileName(F), "^[0-9A-Fa-f]{16}$")).OrderBy(Function(F) F).ToList()
    End Function

    Private Function TagUID(ByVal TagFile As String) As UInt64
        Return Convert.ToUInt64(Path.GetFileName(TagFile), 16)
    End Function

    Private Function Frame(ByVal Id As Byte, ByVal Data() As Byte) As Byte()
        Return Frame(Id, New List(Of Byte()) From {Data}, False)
    End Function

    ''' <summary>
    ''' A NOTADDRESSED reply: header, id, length and data, or for variable length 255, each item as
    ''' length and bytes, and 255; then the CRC of all bytes after the header, high byte first.
    ''' </summary>
    Private Function Frame(ByVal Id As Byte, ByVal Items As List(Of Byte()), ByVal VariableLength As Boolean) As Byte()
        Dim Bytes As New List(Of Byte) From {StxE2Frame.StxE2FrameType.NOTADDRESSED, Id}
        If VariableLength Then
            Bytes.Add(255)
            For Each Item In Items
                Bytes.Add(CByte(Item.Length))
                Bytes.AddRange(Item)
            Next
            Bytes.Add(255)
        Else
            Bytes.Add(CByte(Items(0).Length))
            Bytes.AddRange(Items(0))
        End If
        Dim CRC As UInt16 = StxE2Frame.CalcCRC(Bytes.ToArray(), 1, Bytes.Count - 1)
        Bytes.Add(CByte(CRC >> 8))
        Bytes.Add(CByte(CRC And &HFF))
        Return Bytes.ToArray()
    End Function
End Module
