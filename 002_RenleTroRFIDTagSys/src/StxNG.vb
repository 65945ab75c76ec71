' Connects to a reader over a byte stream, sends payloads wrapped in StxNGFrame and reassembles
' received frames, working like StxE2 but with StxNG frames and payloads. Incoming bytes collect
' in a hold buffer, and the receive handler consumes it frame by frame with StxNGFrame.TryParse.
' Each parsed frame is stored in a shared RxFrameEvent, and its event is set. TxCommand resets
' that event before sending, and RxResponse waits on it and returns the stored frame's payload.
Imports RenleTro.Communications

Public Class StxNG
    Private mRdrCom As ByteStreamIO
    ''' <summary>
    ''' Received bytes not yet parsed into a frame, carried over to the next received block.
    ''' </summary>
    Private mRxDataHoldBuffer() As Byte = {}

    Friend Class RxFrameEvent
        Public [Event] As New Threading.ManualResetEvent(False)
        Public RxFrame As StxNGFrame = Nothing
        Public Sub [Set](RxFrame As StxNGFrame)
            Me.RxFrame = RxFrame
            Me.[Event].Set()
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the latest received frame; frames that arrive before RxResponse reads it
    ''' overwrite one another.
    ''' </summary>
    Private mRxEvent As New RxFrameEvent

    Public ReadOnly Property IsConnected() As Boolean
        Get
            If mRdrCom Is Nothing Then Return False
            Return mRdrCom.IsConnected
        End Get
    End Property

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

    Public Sub Disconnect()
        If mRdrCom IsNot Nothing Then
            RemoveHandler mRdrCom.DataRx, AddressOf mRdrCom_DataRx
            If mRdrCom.IsConnected Then
                mRdrCom.Disconnect()
            End If
        End If
    End Sub

    Public Function TxCommand(Payload As StxNGPayload) As Boolean
        ' Sends to address 0.
        Return TxCommand(0, Payload)
    End Function

    Public Function TxCommand(Adrs As Byte, Payload As StxNGPayload) As Boolean
        Try
            mRxEvent.Event.Reset()
            Dim Frame As New StxNGFrame(Adrs, Payload)
            DebugPrintFrame("Tx", Frame)
            Dim BytesToSend = Frame.GetFrameBytes
            Return mRdrCom.Send(BytesToSend, BytesToSend.Length)
        Catch ex As Exception
            ' Unlike StxE2, a failure is logged at DEBUG level before False is returned; calling
            ' before Connect also ends here.
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.DEBUG, "Exception in StxNG.TxCommand: {0}", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the payload of the latest received frame, or Nothing after Timeout milliseconds,
    ''' where -1 waits without limit. The event stays set until the next TxCommand, so repeated
    ''' calls give the same payload.
    ''' </summary>
    Public Function RxResponse(Optional Timeout As Integer = -1) As StxNGPayload
        If mRxEvent.Event.WaitOne(Timeout, False) Then
            Return mRxEvent.RxFrame.GetPayload
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The loop ends only when TryParse returns Nothing, and whatever it leaves in BufferedData is
    ''' kept for the next block.
    ''' </summary>
    Private Sub mRdrCom_DataRx(RdrCom As ByteStreamIO, Data() As Byte, Count As Integer)
        Dim BufferedData() As Byte = RenleTro.Utility.ArrayEx.Concat(mRxDataHoldBuffer, mRxDataHoldBuffer.Length, Data, Count)
        Do While BufferedData.Length > 0
            Dim RxFrame As StxNGFrame = StxNGFrame.TryParse(BufferedData)
            If RxFrame Is Nothing Then Exit Do
            DebugPrintFrame("Rx", RxFrame)
            mRxEvent.Set(RxFrame)
        Loop
        mRxDataHoldBuffer = BufferedData
    End Sub

    Private Shared Sub DebugPrintFrame(Label As String, Frame As StxNGFrame)
    End Sub

End Class
