Namespace RFID.ISO15693
    ''' <summary>
    ''' ISO 15693 request flags (bits 1 to 7). Select, Address and Option apply when the inventory
    ''' flag is clear.
    ''' </summary>
    <Flags()>
    Public Enum RequestFlags As Byte
        None = 0
        SubCarrier = &H1
        SingleSubC = SubCarrier
        HighDataRate = &H2
        Inventory = &H4
        InventoryFlag = Inventory
        [Select] = &H10
        Addressed = &H20
        Address = Addressed
        AddressFlag = Addressed
        [Option] = &H40
        OptionFlag = [Option]
    End Enum

    ''' <summary>
    ''' ISO 15693 command codes.
    ''' </summary>
    Public Enum CommandId As Byte
        Inventory = &H1
        InventoryCommand = Inventory
        ReadSingleBlock = &H20
        WriteSingleBlock = &H21
        LockBlock = &H22
        ReadMultipleBlocks = &H23
        WriteMultipleBlocks = &H24
        WriteAFI = &H27
        LockAFI = &H28
        WriteDSFID = &H29
        LockDSFID = &H2A
        GetSystemInfo = &H2B
        GetSystemInformation = GetSystemInfo
        GetBlockSecurityStatus = &H2C
        GetMultipleBlockSecurityStatus = GetBlockSecurityStatus
    End Enum

    ''' <summary>
    ''' Information flags of a Get System Information reply: which optional fields follow the UID.
    ''' </summary>
    <Flags()>
    Public Enum InfoFlag As Byte
        None = 0
        DSFID = &H1
        AFI = &H2
        MemorySize = &H4
        ICReference = &H8
    End Enum

    Public Class ISO15693Command
        Public Flags As RequestFlags
        Public CmdId As Byte
        Public Data() As Byte = {}

        Public Sub New(ByVal Flags As RequestFlags, ByVal CmdId As CommandId)
            Me.Flags = Flags
            Me.CmdId = CmdId
        End Sub

        Public Sub SetData(ByVal Data() As Byte)
            Me.Data = Data
        End Sub
    End Class

    ''' <summary>
    ''' A tag's reply: a response-flags byte, then the payload. With the error flag (bit 1) set the
    ''' payload starts with the error code.
    ''' </summary>
    Public Class ISO15693Response
        Public Flags As Byte
        Public Data() As Byte

        Public ReadOnly Property IsError() As Boolean
            Get
                Return (Flags And &H1) <> 0
            End Get
        End Property

        ''' <summary>The error code of an error reply, 0 otherwise.</summary>
        Public ReadOnly Property ErrId() As Byte
            Get
                If IsError AndAlso Data.Length > 0 Then Return Data(0)
                Return 0
            End Get
        End Property

        Public Shared Function TryParse(ByVal Bytes() As Byte) As ISO15693Response
            If Bytes Is Nothing Then Return Nothing
            Return TryParse(Bytes, 0, Bytes.Length)
        End Function

        ''' <summary>Nothing when the range holds no flags byte.</summary>
        Public Shared Function TryParse(ByVal Bytes() As Byte, ByVal Offset As Integer, ByVal Count As Integer) As ISO15693Response
            If Bytes Is Nothing OrElse Count < 1 OrElse Offset < 0 OrElse Offset + Count > Bytes.Length Then Return Nothing
            Dim Rsp As New ISO15693Response()
            Rsp.Flags = Bytes(Offset)
            ReDim Rsp.Data(Count - 2)
            Array.Copy(Bytes, Offset + 1, Rsp.Data, 0, Count - 1)
            Return Rsp
        End Function
    End Class

    Public Class TagInfo
        Public UID As UInt64
        Public DSFID As Byte
        Public InformationFlag As InfoFlag

        ''' <summary>
        ''' Reads a Get System Information reply: information flags, UID (8 bytes, in the byte
        ''' order the inventory uses), then DSFID when its flag is set. Nothing for an error or a
        ''' short reply.
        ''' </summary>
        Public Shared Function TryParse(ByVal Rsp As ISO15693Response) As TagInfo
            If Rsp Is Nothing OrElse Rsp.IsError OrElse Rsp.Data Is Nothing OrElse Rsp.Data.Length < 9 Then Return Nothing
            Dim TI As New TagInfo()
            TI.InformationFlag = CType(Rsp.Data(0), InfoFlag)
            TI.UID = BitConverter.ToUInt64(Rsp.Data, 1)
            If (TI.InformationFlag And InfoFlag.DSFID) <> 0 AndAlso Rsp.Data.Length > 9 Then TI.DSFID = Rsp.Data(9)
            Return TI
        End Function
    End Class
End Namespace
