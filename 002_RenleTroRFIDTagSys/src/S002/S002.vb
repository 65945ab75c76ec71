Namespace S002

    ''' <summary>
    ''' S002 command codes: SAn is code n, sent in the FrameId byte.
    ''' </summary>
    Public Enum CommandId As Byte
        SA0 = 0
        SA1 = 1
        SA2 = 2
        SA3 = 3
        SA7 = 7
        SA11 = 11
        SA12 = 12
        SA13 = 13
        SA14 = 14
        SA15 = 15
        SA31 = 31
        SA32 = 32
        SA33 = 33
        SA34 = 34
        SA35 = 35
        SA36 = 36
        SA39 = 39
        SA40 = 40
        SA42 = 42
        SA96 = 96
    End Enum

    ''' <summary>
    ''' Reader family, byte 3 of the SA11 reply.
    ''' </summary>
    Public Enum S00xReader As Byte
        S001 = 1
        S002 = 2
        S003 = 3
    End Enum

    ''' <summary>
    ''' The setting SA14 sets or reads (reader errors 138 and 139 name the two).
    ''' </summary>
    Public Enum StandaloneModeParameter As Byte
        Command = 0
        IO = 1
    End Enum

    ''' <summary>
    ''' C270 read addressing; the reader accepts 1 or 2 (error 301).
    ''' </summary>
    Public Enum C270ReadType As Byte
        UnselectedRW = 1
        SelectedRW = 2
    End Enum

    Public Enum C270RefreshAction As Byte
        Refresh = 0
        ResetQuiet = 1
    End Enum

    ''' <summary>
    ''' First byte of an SA40 request; writes and locks combine AlikeWritingRequest with
    ''' UseSavedAirProtocol.
    ''' </summary>
    <Flags()>
    Public Enum S002ISO15693RequestType As Byte
        BasicWritingRequest = 0
        AlikeWritingRequest = 1
        UseSavedAirProtocol = 2
    End Enum

    ''' <summary>
    ''' The reader's standalone I/O: the signal detection pin and the VIO1-4 / DIO1-4 pins, in
    ''' the layout SetIO sends (2 or 0, then the pin mask with VIO1 in bit 0 and DIO4 in bit 7).
    ''' </summary>
    Public Class S00xIO
        Public SignalDetectionPin As Boolean
        Public VIO1, VIO2, VIO3, VIO4 As Boolean
        Public DIO1, DIO2, DIO3, DIO4 As Boolean

        Public Shared Function TryParse(ByVal Data() As Byte) As S00xIO
            If Data Is Nothing OrElse Data.Length < 2 Then Return Nothing
            Dim IO As New S00xIO()
            Dim Mask As Byte = Data(1)
            IO.SignalDetectionPin = (Data(0) And 2) <> 0
            IO.VIO1 = (Mask And &H1) <> 0 : IO.VIO2 = (Mask And &H2) <> 0
            IO.VIO3 = (Mask And &H4) <> 0 : IO.VIO4 = (Mask And &H8) <> 0
            IO.DIO1 = (Mask And &H10) <> 0 : IO.DIO2 = (Mask And &H20) <> 0
            IO.DIO3 = (Mask And &H40) <> 0 : IO.DIO4 = (Mask And &H80) <> 0
            Return IO
        End Function
    End Class

    ''' <summary>
    ''' An S002 command: a NOTADDRESSED frame with the command code in the FrameId byte.
    ''' </summary>
    Public Class S002Command
        Inherits StxE2Frame

        Public Sub New(ByVal CmdId As CommandId)
            MyBase.New(CByte(StxE2FrameType.NOTADDRESSED))
            mFrameId = CmdId
        End Sub
    End Class

    ''' <summary>
    ''' An S002 reply. Its FrameId echoes the command code, or is an error code from 80h up.
    ''' </summary>
    Public Class S002Response
        Inherits StxE2Frame

        Public Sub New(ByVal Frame As StxE2Frame)
            MyBase.New(Frame)
        End Sub

        Public ReadOnly Property ErrId() As Byte
            Get
                Return mFrameId
            End Get
        End Property

        Public ReadOnly Property IsError() As Boolean
            Get
                Return mFrameId > &H7F
            End Get
        End Property

        Public Shared Function TryCreate(ByVal Frame As StxE2Frame) As S002Response
            If Frame IsNot Nothing Then Return New S002Response(Frame)
            Return Nothing
        End Function
    End Class

End Namespace
