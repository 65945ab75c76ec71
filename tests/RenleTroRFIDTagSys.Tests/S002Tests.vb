Imports System.IO
Imports System.Text
Imports RenleTro.RFID
Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.S002

' The reader runs as a program behind socat; one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own RFID field folder and simulated S002 reader (stubs/S002Reader) on a socat pty, and
''' drives it through S002Comm as Armory's S002Controller and SystemManager do. Opening the pty needs the test
''' host to run with LD_PRELOAD=stubs/S002Reader/ptyshim.so.
''' </summary>
Public Class S002Tests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "s002-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Field As String = Path.Combine(Folder, "field")
    Private ReadOnly Port As String = Path.Combine(Folder, "ttyS002")
    Private ReadOnly Socat As Process
    Private ReadOnly Comm As New S002Comm()

    Public Sub New()
        Directory.CreateDirectory(Field)
        Dim Exe As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(S002Tests).Assembly.CodeBase).LocalPath), "S002Reader.exe")
        Dim Info As New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0} ""EXEC:mono {1}""", Port, Exe))
        Info.UseShellExecute = False
        Info.RedirectStandardError = True
        Info.EnvironmentVariables("ARMORY_RFID_FIELD") = Field
        Socat = Process.Start(Info)
        Assert.StartsWith("S002 reader ready", Socat.StandardError.ReadLine())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Comm.Disconnect()
        Socat.Kill()
        Socat.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Puts a tag of 32 blocks into the field.</summary>
    Private Function AddTag(ByVal UID As String) As Byte()
        Dim Memory(127) As Byte
        Call New Random(UID.GetHashCode()).NextBytes(Memory)
        File.WriteAllBytes(Path.Combine(Field, UID), Memory)
        Return Memory
    End Function

    ''' <summary>What S002Controller.S00xInitEntry does.</summary>
    Private Sub ConnectAsTheController()
        Comm.Connect(Port, 38400)
        Assert.True(Comm.UpdateReaderInfo())
        Assert.True(Comm.TurnRFOn(False))
        Assert.True(Comm.SetTagType(TagType.ISO15693))
    End Sub

    <Fact>
    Public Sub ConnectsAndReportsItsVersion()
        Comm.Connect(Port, 38400)
        Assert.True(Comm.IsConnected)
        Assert.Equal("1.0.2", Comm.FirmWareVersion)
        Assert.Equal("LF10149", Comm.ReaderIdentification)
        ' After an error S00xInitEntry connects the same S002Comm again, which first drops the old link.
        Comm.Connect(Port, 38400)
        Assert.True(Comm.IsConnected)
        Assert.True(Comm.TurnRFOn(False))
        Assert.True(Comm.SetTagType(TagType.ISO15693))
    End Sub

    <Fact>
    Public Sub InventoryReturnsEveryTagInTheField()
        ConnectAsTheController()
        Dim Tags As List(Of UInt64) = Nothing
        ' An empty field gives an empty reply: no list and no error, which the controller does not count as a fault.
        Assert.False(Comm.ISOInventory(Tags))
        Assert.Null(Tags)
        Assert.Equal(0, Comm.LastStatusCode)
        Assert.Equal(TagType.NoTag, Comm.CheckTagPresent())

        AddTag("E0040100000012AB")
        AddTag("E007000011223344")
        Assert.True(Comm.ISOInventory(Tags))
        Assert.Equal({&HE0040100000012ABUL, &HE007000011223344UL}, Tags.OrderBy(Function(T) T).ToArray())
        Assert.Equal(TagType.ISO15693, Comm.CheckTagPresent())
    End Sub

    <Fact>
    Public Sub ReadingTwentyEightBlocksReturnsTheTagsBytes()
        Dim Memory() As Byte = AddTag("E0040100000012AB")
        ConnectAsTheController()
        ' SystemManager.ReadTagData: 28 blocks addressed by UID, read 7 blocks at a time.
        Dim Data() As Byte = Nothing
        Assert.True(Comm.ISOReadTagBuffer(&HE0040100000012ABUL, 0, 28, Data, 4))
        Assert.Equal(Memory.Take(112).ToArray(), Data)
        ' S002Controller.GetUserMemory: one block at a time, unaddressed.
        Dim Block() As Byte = Nothing
        Assert.True(Comm.ISOReadSingleBlock(27, Block, 4))
        Assert.Equal(Memory.Skip(108).Take(4).ToArray(), Block)
    End Sub

    <Fact>
    Public Sub WritesChangeTheTagFile()
        Dim Memory() As Byte = AddTag("E007000011223344")
        Dim TagFile As String = Path.Combine(Field, "E007000011223344")
        ConnectAsTheController()
        ' S002Controller.WriteTag and SystemManager: addressed single blocks.
        Dim Block() As Byte = {1, 2, 3, 4}
        Assert.True(Comm.ISOWriteSingleBlock(&HE007000011223344UL, 5, Block, 4, False))
        Array.Copy(Block, 0, Memory, 20, 4)
        Assert.Equal(Memory, File.ReadAllBytes(TagFile))
        ' SystemManager for E007 tags: write timings, then unaddressed blocks with the option flag.
        Assert.True(Comm.ISOSetAlikeWritingRequestTimings(&H3F, 0))
        Dim Text() As Byte = Encoding.UTF8.GetBytes("M4-0012")
        Assert.True(Comm.ISOWriteTagBuffer(0, 2, Text, 4, True))
        Array.Copy(Text, Memory, Text.Length)
        Memory(7) = 0
        Assert.Equal(Memory, File.ReadAllBytes(TagFile))
    End Sub

    <Fact>
    Public Sub ReadsFailAsTheDriverReportsThem()
        AddTag("E0040100000012AB")
        ConnectAsTheController()
        Dim Data() As Byte = Nothing
        ' A tag not in the field: SA40 status 1.
        Assert.False(Comm.ISOReadTagBuffer(&HE0040100000099FFUL, 0, 28, Data, 4))
        Assert.Null(Data)
        Assert.Equal(1, Comm.LastStatusCode)
        Assert.Equal("No Tag", Comm.LastISOCMDStatusMessage)
        ' A block past the tag's memory: the tag's ISO error 10h.
        Assert.False(Comm.ISOReadSingleBlock(&HE0040100000012ABUL, 40, Data, 4))
        Assert.Equal(&H10, Comm.LastStatusCode)
        ' With the RF off the reader answers with error 136.
        Assert.True(Comm.TurnRFOff())
        Assert.False(Comm.ISOReadSingleBlock(&HE0040100000012ABUL, 0, Data, 4))
        Assert.Equal("RF is NOT On", Comm.LastStatusMessage)
    End Sub

End Class

Public Class StxE2Tests

    <Fact>
    Public Sub StxE2FramingRules()
        ' CRC-16 with polynomial 8408h from 0: the standard check value of "123456789".
        Assert.Equal(CUShort(&H2189), StxE2Frame.CalcCRC(Encoding.ASCII.GetBytes("123456789")))
        ' A NOTADDRESSED command: header, id, length, data, then the CRC of all but the header, high byte first.
        Dim Cmd As New S002Command(CommandId.SA12)
        Cmd.SetData({&H13})
        Dim Bytes() As Byte = Cmd.GetFrameBytes()
        Dim CRC As UInt16 = StxE2Frame.CalcCRC(Bytes, 1, 3)
        Assert.Equal({CByte(14), CByte(12), CByte(1), CByte(&H13), CByte(CRC >> 8), CByte(CRC And &HFF)}, Bytes)

        ' A variable-length reply: 255, then length-prefixed items until 255; an empty item is kept, and the
        ' bytes after the frame stay for the next one.
        Dim Reply() As Byte = {14, 40, 255, 2, 7, 8, 0, 1, 9, 255, 0, 0, 30, 11}
        Dim Whole() As Byte = Reply
        Dim Frame As StxE2Frame = StxE2Frame.TryParse(Reply)
        Assert.True(Frame.IsVariableLength)
        Assert.Equal(40, Frame.FrameId)
        Assert.Equal(3, Frame.Data.Count)
        Assert.Equal({CByte(7), CByte(8)}, Frame.Data(0))
        Assert.Empty(Frame.Data(1))
        Assert.Equal({CByte(9)}, Frame.Data(2))
        Assert.Equal({CByte(30), CByte(11)}, Reply)
        ' Until the end marker (or for a fixed frame, the CRC) has arrived there is no frame and nothing is used up.
        Dim Part() As Byte = Whole.Take(9).ToArray()
        Assert.Null(StxE2Frame.TryParse(Part))
        Assert.Equal(9, Part.Length)
        Part = Bytes.Take(5).ToArray()
        Assert.Null(StxE2Frame.TryParse(Part))
        Assert.Equal(5, Part.Length)
        ' An unknown header throws the buffer away.
        Part = {99, 14, 12, 0, 0, 0}
        Assert.Null(StxE2Frame.TryParse(Part))
        Assert.Empty(Part)
    End Sub
End Class
