Imports System.IO
Imports System.Threading
Imports Armory
Imports RenleTro.RFID.TagSys.L400

''' <summary>
''' The readers through Armory's controllers, as the forms create them, on the RFID field folder
''' (ARMORY_RFID_FIELD): a tag file put into the field reaches SystemManager's TagRead event, and a badge
''' written as frmDuplicateBadge writes it changes the tag file.
''' </summary>
' ARMORY_RFID_FIELD is the whole process's: these run one at a time with the other tests that set it.
<Collection("Armory My.Settings")>
Public Class ReaderTests
    Private Const UID As ULong = &HE0040100000012ABUL

    Private Shared Function NewField() As String
        Dim field As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(field)
        Environment.SetEnvironmentVariable("ARMORY_RFID_FIELD", field)
        Return field
    End Function

    ' Puts a blank tag (32 blocks) into the field once scanning runs and waits for SystemManager's TagRead
    ' (TagData when the controller also read the tag's memory, as S002Controller does).
    Private Shared Function TagSeen(ByVal SysMgr As SystemManager, ByVal Field As String) As String
        Dim seen As New ManualResetEvent(False)
        AddHandler SysMgr.TagRead, Sub(TID As ULong)
                                       If TID = UID Then seen.Set()
                                   End Sub
        AddHandler SysMgr.TagData, Sub(TID As ULong, UserMem As Byte())
                                       If TID = UID AndAlso UserMem.Length = 112 Then seen.Set()
                                   End Sub
        SysMgr.EnableRFIDReader()
        Dim tagFile As String = Path.Combine(Field, UID.ToString("X16"))
        File.WriteAllBytes(tagFile, New Byte(127) {})
        Assert.True(seen.WaitOne(20000), "the tag did not reach TagRead")
        Return tagFile
    End Function

    Private Shared ReadOnly Badge() As Byte = Text.Encoding.UTF8.GetBytes(("Smith" & Chr(3) & "John" & Chr(3) & "1234").PadRight(112))

    <Fact>
    Public Sub L400TagReadAndBadgeWrite()
        Dim field As String = NewField()
        Dim sysMgr As New SystemManager()
        sysMgr.Reader_Type = SystemManager.ReaderType.L400
        Dim ctrl As New L400Controller("127.0.0.1", New RFConfiguration(TagType.ISO15693, 1, 1, 100))
        ctrl.Start()
        sysMgr.L400Ctrl = ctrl
        Try
            Dim tagFile As String = TagSeen(sysMgr, field)

            ' frmDuplicateBadge.WriteTag: scanning off, then WriteTag with the UID from BitConverter.
            ctrl.AutoScanning = False
            Assert.True(ctrl.WriteTag(CType(Badge.Clone(), Byte()), BitConverter.GetBytes(UID)))
            Dim memory() As Byte = File.ReadAllBytes(tagFile)
            Assert.Equal(Badge, memory.Take(112).ToArray())
            Assert.Equal(128, memory.Length)
        Finally
            ctrl.ShutdownWithWait(5000)
        End Try
    End Sub

    ' The simulated S002 reader started as the README starts it (stubs/S002Reader/start.sh), its pty link and pid
    ' file in Run; this process opens the pty through the LD_PRELOAD shim (tests/Directory.Build.props).
    Private Shared Sub StartS002(ByVal Run As String)
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(root, "stubs"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Dim info As New ProcessStartInfo("sh", """" & Path.Combine(root, "stubs/S002Reader/start.sh") & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("ARMORY_RUN") = Run
        Using sh As Process = Process.Start(info)
            Assert.True(sh.WaitForExit(60000) AndAlso sh.ExitCode = 0, "the S002 simulator did not start")
        End Using
    End Sub

    <Fact>
    Public Sub S002TagReadAndBadgeWrite()
        Dim field As String = NewField()
        Dim run As String = field & ".run"
        StartS002(run)
        Dim sysMgr As New SystemManager()
        sysMgr.Reader_Type = SystemManager.ReaderType.S002
        Dim ctrl As New S002Controller(Path.Combine(run, "ttyS002"))
        ctrl.Start()
        sysMgr.S002Ctrl = ctrl
        Try
            Dim tagFile As String = TagSeen(sysMgr, field)

            ' frmDuplicateBadge.WriteTag: scanning off, then WriteTag from block 0 (the UID does not start E005).
            ctrl.AutoScanning = False
            SpinWait.SpinUntil(Function() Not ctrl.AutoScanning, 5000)
            Assert.True(ctrl.WriteTag(UID, 0, Badge, False))
            Assert.Equal(Badge, File.ReadAllBytes(tagFile).Take(112).ToArray())

            ' With a second tag in the field, each tag's memory is read from that tag.
            Dim second As ULong = UID + 1UL
            Dim memories As New Concurrent.ConcurrentDictionary(Of ULong, Byte())
            AddHandler sysMgr.TagData, Sub(TID As ULong, UserMem As Byte()) memories(TID) = UserMem
            File.WriteAllBytes(Path.Combine(field, second.ToString("X16")), Enumerable.Repeat(CByte(65), 128).ToArray())
            ctrl.AutoScanning = True
            Assert.True(SpinWait.SpinUntil(Function() memories.Count = 2, 20000), "the two tags' memory did not reach TagData")
            Assert.Equal(Badge, memories(UID))
            Assert.Equal(Enumerable.Repeat(CByte(65), 112).ToArray(), memories(second))
        Finally
            ctrl.ShutdownWithWait(5000)
            Process.GetProcessById(CInt(File.ReadAllText(Path.Combine(run, "S002Reader.pid")))).Kill()
        End Try
    End Sub
End Class
