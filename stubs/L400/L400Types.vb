' Stand-in types of the L400 driver (RenleTro.RFID.TagSys.L400), which is the maker's and not in the code: only the
' members Armory's L400Controller and forms use, with the names they use. Values of their own, kept by L400Comm.

Public Enum StatusCodes
    NotConnected = -1
    NewSuccess = 0
    CommandFailed = 1
End Enum

Public Enum TagType
    ISO15693 = 1
    iso15693Tag = ISO15693
    All_ISO15693_Tag_Types = 2
    IcodeSli = 3
    Iso18000_3m3 = 4
    EPC_C1G2 = 5
    EPC_CLASS1_GEN1A = 6
End Enum

' The parameter that the forms set before a write; frmDuplicateBadge.vb sets it as number 10.
Public Enum ParamType
    iso15693tra_support = 10
End Enum

Public Enum TagParameter
    ISO18000_PRIVATE = 10
End Enum

Public Enum LCDMode
    CustomMessage = 1
End Enum

Public Enum LCDLine
    Top = 0
    Bottom = 1
End Enum

<Flags()> Public Enum ReadModeMask
    MuxPatterns = 1
End Enum

<Flags()> Public Enum TagEventMask
    SignalChanged = 1
End Enum

Public Class SystemInformation
End Class

' Armory's L400Controller keeps one (RFID.L400.vb:28) and calls nothing on it.
Public Class L400Control
End Class

Public Class RFConfiguration
    Public RFTagType As TagType
    Public EmitChannelMask As UInteger
    Public RcvChannelMask As UInteger
    Public OutPutPower_mW As UShort

    Public Sub New()
    End Sub

    Public Sub New(ByVal Source As RFConfiguration)
        Me.New(Source.RFTagType, Source.EmitChannelMask, Source.RcvChannelMask, Source.OutPutPower_mW)
    End Sub

    Public Sub New(ByVal RFTagType As TagType, ByVal EmitChannelMask As UInteger, ByVal RcvChannelMask As UInteger, ByVal OutPutPower_mW As UShort)
        Me.RFTagType = RFTagType
        Me.EmitChannelMask = EmitChannelMask
        Me.RcvChannelMask = RcvChannelMask
        Me.OutPutPower_mW = OutPutPower_mW
    End Sub
End Class

Public Class MuxPattern
    Public RFTagType As TagType
    Public EmitChannelMask As UInteger
    Public RcvChannelMask As UInteger
    Public PhaseShiftMask As UInteger
    Public OutPutPower_mW As UShort
    Public MaxTime_ms As Integer
    Public MaxRounds As Integer
End Class

' TagData is the UID, most significant byte first.
Public Class TagEvent
    Public Channel As Byte
    Public EventType As TagEventMask
    Public TagData() As Byte
    Public TagInfo() As Byte
    Public TagSignal As Integer
    Public TagType As TagType
    Public TimeStamp As DateTime
End Class

Public Class L400TagReport
    Public Channel As Byte
    Public EventType As TagEventMask
    Public TagInfo() As Byte
    Public TagSignal As Integer
    Public TagType As TagType
    Public TimeStamp As DateTime
    Public TagUserMemory() As Byte
    Private mTagData() As Byte

    Public Sub SetTagData(ByVal Data() As Byte)
        mTagData = Data
    End Sub

    Public ReadOnly Property TagData() As Byte()
        Get
            Return mTagData
        End Get
    End Property
End Class
