' Turns reader command and error bytes into readable text, and wraps StxE2Frame as fast-mode
' command frames and as response frames. S004Command fixes the header to the FASTMODE type and
' keeps the command id in the frame id byte, limited to 00h–7Fh. S004Response reads that same
' frame id byte either as a command id or as an error id. A value above 7Fh marks an error, which
' matches the codes ErrorIdToString knows, since all of them are 128 or more. Both ToString
' overrides build their text with the two module functions.
Imports RenleTro.RFID.ISO15693.RFIDTag
Imports RenleTro.Utility

Namespace S004

Public Module S004Support
    ''' <summary>
    ''' Returns the CommandId name for the byte, or the number itself when the enum defines no name
    ''' for it. When a name containing "Get" has a "Set" counterpart with the same value, the label
    ''' is widened, so GetX becomes Get/SetX. If no such Set name exists, Enum.Parse throws and the
    ''' exception is swallowed, which leaves the plain name.
    ''' </summary>
    Public Function CommandIdToString(CmdId As Byte) As String
        Dim CmdStr As String = CType(CmdId, CommandId).ToString
        If (CmdStr.IndexOf("Get", StringComparison.Ordinal) >= 0) Then
            Try
                Dim Id As CommandId
                Dim SetStr As String = CmdStr.Replace("Get", "Set")
                Id = CType([Enum].Parse(GetType(CommandId), SetStr), CommandId)
                If (Id = CmdId) Then CmdStr = CmdStr.Replace("Get", "Get/Set")
            Catch ex As Exception
            End Try
        End If
        Return CmdStr
    End Function

    ''' <summary>
    ''' Maps a reader error byte to a message. Unlisted values fall to Case Else, which appends the
    ''' byte in decimal, so 250 gives "Unknown Error Id: 250".
    ''' </summary>
    Public Function ErrorIdToString(ErrId As Byte) As String
        Dim Str As String = Nothing
        Select Case ErrId
            Case 128 : Str = "Unknown Tag"
            Case 129 : Str = "Reader Buffer is Full"
            Case 130 : Str = "Invalid Number of Pages and/or Number of Blocks"
            Case 134 : Str = "Incorrect Chip Configuration for this Command"
            Case 136 : Str = "RF is NOT On"
            Case 137 : Str = "Unstable Receiver"
            Case 160 : Str = "Unknown Command"
            Case 164 : Str = "Incorrect Number of Data"
            Case 175 : Str = "EEPROM Failure"
            Case 196 : Str = "No Chip Found In The Field"
            Case 197 : Str = "Can NOT Read the Chip"
            Case 199 : Str = "Incorrect Password"
            Case 200 : Str = "Write Error"
            Case 202 : Str = "Locked Access To A Tag"
            Case 204 : Str = "Collision"
            Case 205 : Str = "Impossible Read After Write"
            Case Else : Str = "Unknown Error Id: " & ErrId
        End Select
        Return Str
    End Function

End Module

Friend Class S004Command
    Inherits StxE2Frame

    Const COMMAND_FRAME_TYPE As StxE2FrameType = StxE2FrameType.FASTMODE   ' Fast mode frame (<0x1E><Cmd><Len>... [<Data>])

    Sub New(CmdId As CommandId)
        MyBase.New(CType(COMMAND_FRAME_TYPE, Byte))
        Me.CmdId = CmdId
    End Sub

    Sub New(CmdId As CommandId, Data() As Byte)
        MyBase.New(CType(COMMAND_FRAME_TYPE, Byte))
        Me.CmdId = CmdId
        SetData(Data)
    End Sub

    ''' <summary>
    ''' Unlike the array overload, this appends each given chunk as one list entry to the list the
    ''' base class already created. The chunk arrays are the caller's own objects.
    ''' </summary>
    Sub New(CmdId As CommandId, Data As List(Of Byte()))
        MyBase.New(COMMAND_FRAME_TYPE)
        Me.CmdId = CmdId
        mData.AddRange(Data)
    End Sub

    Public Property CmdId As CommandId
        Get
            Return mFrameId
        End Get
        Set(value As CommandId)
            ' Rejects ids above 7Fh, because S004Response.IsError reports that range as an error.
            If value > &H7F Then Throw New ArgumentOutOfRangeException("CmdId", value, "CmdId must be between 00h and 7Fh")
            mFrameId = value
        End Set
    End Property

    ''' <summary>
    ''' Renders the command name followed by every data chunk in two-digit hex.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Dim sb As String = String.Format("{0}: ", CommandIdToString(CmdId))
        If mData IsNot Nothing Then
            For Each Bytes In mData
                sb &= ArrayEx.AsString(Bytes, "X2", " ")
            Next
        End If
        Return sb
    End Function

End Class


Friend Class S004Response
    Inherits StxE2Frame

    Private Const SUCCESS_ERRID_MASK As Byte = &H7F

    Public Sub New(Frame As StxE2Frame)
        MyBase.New(Frame)
    End Sub

    ''' <summary>
    ''' Sets only the id and data; header and address keep their default of zero.
    ''' </summary>
    Public Sub New(ErrId As Byte, Data() As Byte)
        mFrameId = ErrId
        SetData(Data)
    End Sub

    ''' <summary>
    ''' CmdId and ErrId are two typed views of the same frame id byte, and IsError decides which one
    ''' is meaningful.
    ''' </summary>
    Public Property CmdId As CommandId
        Get
            Return mFrameId
        End Get
        Set(value As CommandId)
            mFrameId = value
        End Set
    End Property

    Public Property ErrId As ErrorId
        Get
            Return mFrameId
        End Get
        Set(value As ErrorId)
            mFrameId = value
        End Set
    End Property

    ''' <summary>
    ''' A frame id above 7Fh means the byte is an error code rather than a command id.
    ''' </summary>
    Public ReadOnly Property IsError As Boolean
        Get
            Return mFrameId > SUCCESS_ERRID_MASK
        End Get
    End Property

    ''' <summary>
    ''' On success, each chunk is shown in hex followed by "; ". TrimEnd then removes only the last
    ''' space, so the text ends in ";". An error shows the id in hex plus its message, so C4h gives
    ''' "C4h: No Chip Found In The Field".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As String = Nothing
        Dim Bytes() As Byte
        If Not IsError Then
            sb = String.Format("{0}: ", CommandIdToString(CmdId))
            If mData IsNot Nothing Then
                For Each Bytes In mData
                    sb &= ArrayEx.AsString(Bytes, "X2", " ") & "; "
                Next
                sb = sb.TrimEnd(" "c)
            End If
        Else
            sb = String.Format("{0:X2}h: {1}", FrameId, ErrorIdToString(ErrId))
        End If
        Return sb
    End Function

    ''' <summary>
    ''' Wraps a received frame and passes Nothing through unchanged, such as the Nothing that
    ''' StxE2.RxResponse returns on timeout.
    ''' </summary>
    Public Shared Shadows Function TryCreate(Frame As StxE2Frame) As S004Response
        If Frame IsNot Nothing Then Return New S004Response(Frame)
        Return Nothing
    End Function

End Class

End Namespace
