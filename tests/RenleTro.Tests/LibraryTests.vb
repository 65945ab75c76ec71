Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports RenleTro.Communications
Imports RenleTro.Logger
Imports RenleTro.RFID.ISO15693
Imports RenleTro.Threading
Imports RenleTro.Utility
Imports RenleTro.Windows.Forms

' Windows Forms under Mono wants one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test builds its own objects and resources, so no test depends on state left by another.
''' </summary>
Public Class LibraryTests

    <Fact>
    Public Sub FileLoggerWritesTheDaysFileAndFiltersByLevel()
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "renletro-log-" & Guid.NewGuid().ToString("N"))
        Dim Log As New FileLogger(LogLevel.Warning, Dir, "Test")
        ' With the threshold at Warning, the test expects Error and Err to be kept and Debug to be
        ' dropped.
        Log.LogMsg(LogLevel.Error, "disk {0} full", 3)
        Log.LogMsg(LogLevel.Debug, "not kept")
        Log.LogMsg(LogLevel.Err, "disk {0} gone", 4)
        Dim FileName As String = Path.Combine(Dir, "Test - " & Date.Now.ToString("yyyy-MM-dd") & ".log")
        Assert.Equal(FileName, Log.CurrentLogFileName)
        Dim Lines() As String = File.ReadAllLines(FileName)
        Assert.Equal(2, Lines.Length)
        ' Only the end of each line is checked, so whatever the logger writes before the level
        ' name is not pinned down.
        Assert.EndsWith(": Error: disk 3 full", Lines(0))
        Assert.EndsWith(": Err: disk 4 gone", Lines(1))
        Directory.Delete(Dir, True)
    End Sub

    <Fact>
    Public Sub GUILoggerFillsItsListView()
        Using Lv As New ListView()
            ' With the threshold at Information, Critical and Warning are listed but Configuration
            ' is not.
            Dim Log As New GUILogger(LogLevel.Information, Lv)
            Log.LogMsg(LogLevel.Critical, "c")
            Log.LogMsg(LogLevel.Warning, "w {0}", 1)
            Log.LogMsg(LogLevel.Configuration, "not shown")
            ' The logger adds the three columns itself; sub-item 1 holds the level name and
            ' sub-item 2 the formatted message.
            Assert.Equal(3, Lv.Columns.Count)
            Assert.Equal(2, Lv.Items.Count)
            Assert.Equal(Color.LightPink, Lv.Items(0).BackColor)
            Assert.Equal("Warning", Lv.Items(1).SubItems(1).Text)
            Assert.Equal("w 1", Lv.Items(1).SubItems(2).Text)
            Assert.Equal(Color.LightGoldenrodYellow, Lv.Items(1).BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ByteWriterAndByteReaderRoundTrip()
        ' Both byte orders write and read back the same three values.
        For Each LittleEndian In {False, True}
            Dim bw As New ByteWriter(LittleEndian)
            bw.Write(CUShort(&H1234))
            bw.Write(CUInt(&HA1B2C3D4UI))
            bw.Write(-5L)
            Dim Data() As Byte = bw.Data
            ' The sizes are 2 + 4 + 8 = 14 bytes, so nothing such as a length or padding is added
            ' between values.
            Assert.Equal(14, Data.Length)
            ' The first byte of &H1234 is the low byte &H34 in little-endian order and the high
            ' byte &H12 in big-endian order.
            Assert.Equal(If(LittleEndian, &H34, &H12), CInt(Data(0)))
            Dim br As New ByteReader(Data, LittleEndian)
            Assert.Equal(CUShort(&H1234), br.ReadUInt16())
            Assert.Equal(&HA1B2C3D4UI, br.ReadUInt32())
            Assert.Equal(-5L, br.ReadInt64())
            ' EndOfData becomes true once exactly 14 bytes have been read.
            Assert.True(br.EndOfData)
        Next
    End Sub

    <Fact>
    Public Sub BlockingQueueIsFirstInFirstOutAndBounded()
        ' The queue has a capacity of 2.
        Dim Q As New BlockingQueue(Of Integer)(2)
        Q.Enqueue(1)
        Q.Enqueue(2)
        Assert.False(Q.TryEnqueue(3))
        Assert.False(Q.TryEnqueue(3, 50))
        ' WaitDequeue is a wait handle that is signalled while items can be taken. WaitOne(0)
        ' polls it without blocking.
        Assert.True(Q.WaitDequeue.WaitOne(0))
        Assert.Equal(1, Q.Dequeue())
        Assert.Equal(2, Q.Dequeue(100))
        Dim Item As Integer
        ' The queue is now empty, so the timed TryDequeue returns False after 50 ms.
        Assert.False(Q.TryDequeue(Item, 50))
        ' A dequeue waiting on another thread gets an item enqueued later.
        Dim Waiter = System.Threading.Tasks.Task.Run(Function() Q.Dequeue(5000))
        ' The pause lets the task start waiting before the item arrives. The 5000 ms limit keeps
        ' the test from hanging if the item never comes.
        Thread.Sleep(100)
        Q.Enqueue(7)
        Assert.Equal(7, Waiter.Result)
    End Sub

    <Fact>
    Public Sub HexConversions()
        ' An odd-length string is padded on the left, so "ABC" becomes 0A BC.
        Assert.Equal(New Byte() {&HA, &HBC}, HexStringToByteArray("ABC"))
        ' This string is padded to whole 16-bit words from the left, so "12345" becomes 0001 2345.
        Assert.Equal(New UShort() {1, &H2345}, HexStringToUInt16Array("12345"))
        Assert.Empty(HexStringToByteArray(""))
        Assert.Throws(Of ArgumentException)(Function() HexStringToByteArray("0G"))
        ' The byte is reinterpreted as two's complement: 200 - 256 = -56.
        Assert.Equal(CSByte(-56), ByteToSByte(200))
    End Sub

    <Fact>
    Public Sub StringWriterWithEncodingNamesItsEncodingInXml()
        Dim Doc As New Xml.XmlDocument()
        Doc.LoadXml("<a>é</a>")
        ' A plain StringWriter reports UTF-16, and XmlDocument.Save writes the writer's encoding
        ' into the declaration. This writer must report UTF-8 instead.
        Using sw As New StringWriterWithEncoding(Encoding.UTF8)
            Doc.Save(sw)
            Assert.Contains("encoding=""utf-8""", sw.ToString())
            Assert.Contains("<a>é</a>", sw.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub FormValidatorJudgesATextBox()
        Using Tb As New TextBox()
            Tb.BackColor = Color.White
            Dim Fv As New FormValidator()
            Fv.AddInteger(Tb, 5, 1, 10)
            ' Nothing has been typed into the box, so it passes on whatever AddInteger leaves in
            ' it.
            Assert.True(Fv.AllControlsAreValid())
            Tb.Text = "20"
            ' 20 lies outside the range 1 to 10. The box becomes the first invalid control and is
            ' painted InvalidBackColor.
            Assert.Same(Tb, Fv.GetFirstInvalidControl())
            Assert.Equal(FormValidator.InvalidBackColor, Tb.BackColor)
            Tb.Text = "7"
            Assert.True(Fv.IsControlValid(Tb))
            Assert.Equal(Color.White, Tb.BackColor)
            ' A Long rule takes a negative value within its range.
            Dim LongTb As New TextBox()
            Fv.AddLong(LongTb, -5, -10, 10)
            Assert.True(Fv.IsControlValid(LongTb))
        End Using
    End Sub

    <Fact>
    Public Sub AboutBoxOpensAndClosesWithOK()
        Dim Seen As String = Nothing
        ' AboutBox.Show blocks until the dialog closes. This timer ticks on the same UI thread
        ' while the dialog runs its message loop, records the title and presses the accept button.
        ' It stops itself first so that later ticks do not click again.
        Dim T As New System.Windows.Forms.Timer() With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms
                                   If TypeOf F Is AboutBoxDialog Then
                                       T.Stop()
                                       Seen = F.Text
                                       CType(F.AcceptButton, Button).PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        T.Start()
        AboutBox.Show()
        T.Dispose()
        Assert.StartsWith("About ", Seen)
    End Sub

    <Fact>
    Public Sub EthernetConnectionTalksToALoopbackListener()
        ' Port 0 lets the system pick a free port, which is read back on the next line.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Dim Received As New List(Of Byte)
        Dim Got As New ManualResetEvent(False)
        Dim Conn As New EthernetConnection("127.0.0.1", Port)
        ' The three bytes may arrive over several DataRx events, so they are gathered until all
        ' three are in. The SyncLock is needed because the handler runs off the test thread. Count
        ' limits the copy to the valid part of Data.
        AddHandler Conn.DataRx, Sub(s, Data, Count)
                                    SyncLock Received
                                        Received.AddRange(Data.Take(Count))
                                        If Received.Count >= 3 Then Got.Set()
                                    End SyncLock
                                End Sub
        Conn.Connect()
        Assert.True(Conn.IsConnected)
        Using Peer As TcpClient = Listener.AcceptTcpClient()
            Assert.True(Conn.Send(New Byte() {1, 2, 3, 4}, 2))
            Dim Buf(1) As Byte
            Assert.Equal(2, Peer.GetStream().Read(Buf, 0, 2))
            Assert.Equal(New Byte() {1, 2}, Buf)
            Peer.GetStream().Write(New Byte() {9, 8, 7}, 0, 3)
            Assert.True(Got.WaitOne(5000))
            Assert.Equal(New Byte() {9, 8, 7}, Received.ToArray())
        End Using
        Conn.Disconnect()
        Assert.False(Conn.IsConnected)
        ' After Disconnect, Send returns False instead of throwing.
        Assert.False(Conn.Send(New Byte() {1}, 1))
        Listener.Stop()
        ' Nobody listens any more: Connect does not throw and the link stays down.
        Conn.Connect()
        Assert.False(Conn.IsConnected)
    End Sub

    ''' <summary>
    ''' ThreadMain counts each run and then blocks on ShutdownEvent, so IsRunning stays true until a
    ''' shutdown. Interlocked is used because the count is written on the worker thread and read on
    ''' the test thread.
    ''' </summary>
    Private Class CountingThread
        Inherits ThreadManager
        Public Runs As Integer
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Counting"
            End Get
        End Property
        Protected Overrides Sub ThreadMain()
            Interlocked.Increment(Runs)
            ShutdownEvent.WaitOne()
        End Sub
    End Class

    <Fact>
    Public Sub ThreadManagerStartsAndShutsDownTwice()
        Dim Tm As New CountingThread()
        For i As Integer = 1 To 2
            Tm.Start()
            Assert.True(Tm.IsRunning)
            Assert.True(Tm.ShutdownWithWait(2000))
            Assert.False(Tm.IsRunning)
            Assert.Equal(i, Tm.Runs)
        Next
        ' Start right after a Shutdown (no wait) still gives a fresh run.
        Tm.Start()
        Tm.Shutdown()
        Tm.Start()
        Assert.True(Tm.IsRunning)
        ' A wait of -1 has no time limit.
        Assert.True(Tm.ShutdownWithWait(-1))
        Assert.Equal(4, Tm.Runs)
    End Sub

    <Fact>
    Public Sub ISO15693ResponseParsingRules()
        ' Status byte, then flags 00 and a 4-byte block: Data is what follows the flags.
        Dim Ok = ISO15693Response.TryParse(New Byte() {0, 0, 1, 2, 3, 4}, 1, 5)
        ' An offset of 1 skips the status byte, and a length of 5 covers the flags byte plus the
        ' 4-byte block.
        Assert.False(Ok.IsError)
        Assert.Equal(0, CInt(Ok.ErrId))
        Assert.Equal(New Byte() {1, 2, 3, 4}, Ok.Data)
        ' Error flag set: the next byte is the error code.
        Dim Err = ISO15693Response.TryParse(New Byte() {1, &HF})
        Assert.True(Err.IsError)
        Assert.Equal(&HF, CInt(Err.ErrId))
        ' TagInfo.TryParse returns Nothing for an error response.
        Assert.Null(TagInfo.TryParse(Err))
        Assert.Null(ISO15693Response.TryParse(New Byte() {}))
        ' An offset of 1 with a length of 2 runs past the 2-byte array, so nothing is parsed.
        Assert.Null(ISO15693Response.TryParse(New Byte() {0, 1}, 1, 2))
        ' Get System Information: info flags (DSFID present), UID, DSFID.
        Dim Sys = ISO15693Response.TryParse(New Byte() {0, 1, &HAB, &H12, 0, 0, 0, 1, 4, &HE0, &H77})
        Dim TI = TagInfo.TryParse(Sys)
        ' The UID bytes AB 12 00 00 00 01 04 E0 are read low byte first, which gives
        ' E0040100000012AB. The following byte, 77, is the DSFID.
        Assert.Equal(&HE0040100000012ABUL, TI.UID)
        Assert.Equal(InfoFlag.DSFID, TI.InformationFlag)
        Assert.Equal(&H77, CInt(TI.DSFID))
    End Sub
End Class
