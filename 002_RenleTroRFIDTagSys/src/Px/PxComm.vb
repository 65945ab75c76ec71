' Wraps a card reader that speaks a framed command/response protocol, and offers reader control,
' C240 page access, a C270 inventory and ISO 15693 tag operations as methods that return Boolean.
' The link can be a serial port, a TCP socket or a byte stream the caller already has open. Each
' command is a PxCommand whose payload is built with ByteWriter and sent through the private
' TxCmdRxRsp, which owns the StxE2 link, waits for one reply and records a status code in mError.
' ISO 15693 operations add one more layer: each builds an ISO15693Command, and ISOCmdExec wraps it
' in a reader frame and parses the reply into an ISO15693Response. A Connect overload must succeed
' before any command, because TxCmdRxRsp throws when the link is down; the reader type cached at
' connect time then decides which C240 methods may run.
Imports RenleTro.Communications
Imports RenleTro.Utility
Imports RenleTro.RFID.ISO15693

Namespace Px


''' <summary>
''' Provides access to the TagSys Communication Protocol for Px Readers
''' </summary>
Public Class PxComm
    ''' <summary>
    ''' Default serial speed for the COM-port Connect overload, and the starting value of mBaudRate.
    ''' </summary>
    Public Const DEFAULT_BAUD_RATE As Integer = 38400

#Region "Supported Reader Types"
    ''' <summary>
    ''' Reader type strings are compared with the seven ASCII characters that UpdateReaderInfo
    ''' stores in mReaderInfo.ReaderType. CheckReader uses this one and P101_TEXTILE to decide which
    ''' chip families the connected reader accepts.
    ''' </summary>
    Private Const P101_LIBRARY As String = "LF12039"
    Private Const P101_TEXTILE As String = "LF12041"
    Private Const P101_IL As String = "LF12040"
    Private Const P013 As String = "LF11504"
#End Region


    'Protocol implementation mechanism
    Private mStxE2 As New StxE2

    ''' <summary>
    ''' Milliseconds that TxCmdRxRsp passes to RxResponse as the wait for each reply. It is the same
    ''' for every command, including writes and inventories.
    ''' </summary>
    Private CMD_RESPONSE_TIME_OUT As Integer = 1000 'one second timeout
    Private CMD_FRAME_TYPE As StxE2Frame.StxE2FrameType = StxE2Frame.StxE2FrameType.NotAddressed

    ''' <summary>
    ''' Filled by UpdateReaderInfo during Connect. Because ReaderID is a Structure, both strings are
    ''' Nothing until the first successful version query, so no P101 type string matches it before
    ''' then.
    ''' </summary>
    Private mReaderInfo As ReaderID

    'all our "set" functions use the default passwords
    Private Password1 As UInt64 = 12297829382473034410UL
    ''' <summary>
    ''' Written by C240ClearAccessRights as the new block 0 page 1 protection word, once Password1
    ''' has passed the Password0 check.
    ''' </summary>
    Private Password2 As UInt64 = 0

    Private mBaudRate As Integer = DEFAULT_BAUD_RATE
    ''' <summary>
    ''' Status of the most recent operation. It is 0 after a reply that matches the command,
    ''' negative for link or local failures set in this class, and otherwise an error id taken from
    ''' a reader reply or an ISO response. LastStatusCode and both message properties read it.
    ''' </summary>
    Private mError As Integer
    Private TT As TagType
    ''' <summary>
    ''' True only when the last connect attempt opened the link and UpdateReaderInfo succeeded.
    ''' IsConnected requires it, so a reader that answers but sends a malformed version reply counts
    ''' as not connected.
    ''' </summary>
    Private mConnectionStatus As Boolean = False

    ''' <summary>
    ''' Attaches the protocol to a byte stream that is already open, then asks the reader for its
    ''' version and type. The connection is usable only if that query succeeds.
    ''' </summary>
    Public Sub Connect(ByVal ByteStreamObject As ByteStreamIO)
        mStxE2.Connect(ByteStreamObject)
        If mStxE2.IsConnected Then
            ' UpdateReaderInfo goes through TxCmdRxRsp, which checks only the link state and not
            ' mConnectionStatus, so it can run here before the flag is set.
            mConnectionStatus = UpdateReaderInfo()
        Else
            mConnectionStatus = False
        End If
    End Sub
    ''' <summary>
    ''' Same sequence as the stream overload, but over TCP to the given address; the port defaults
    ''' to 4000.
    ''' </summary>
    Public Sub ConnectEthernet(ByVal IPAddress As String, Optional ByVal PortNumber As Integer = 4000)
        mStxE2.ConnectEthernet(IPAddress, PortNumber)

        If mStxE2.IsConnected Then
            mConnectionStatus = UpdateReaderInfo()
        Else
            mConnectionStatus = False
        End If
    End Sub
    ''' <summary>
    ''' Opens the serial port with 8 data bits, no parity and one stop bit at the given speed, then
    ''' checks the reader the same way the other overloads do.
    ''' </summary>
    Public Sub Connect(ByVal ComPort As String, Optional ByVal BaudRate As Integer = DEFAULT_BAUD_RATE)
        mStxE2.ConnectSerial(ComPort, BaudRate, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
        If mStxE2.IsConnected Then
            mConnectionStatus = UpdateReaderInfo()
        Else
            mConnectionStatus = False
        End If
    End Sub

    ''' <summary>
    ''' Switches RF off and then closes the link. Each step has its own Try, so an exception from
    ''' the RF command (for example, a reader that stopped answering) still lets the link close, and
    ''' Disconnect never throws.
    ''' </summary>
    Public Sub Disconnect()
        Try
            ' IsConnected is checked first because TxCmdRxRsp throws when the link is down, and
            ' sending the RF command is pointless when the reader was never identified.
            If IsConnected Then
                TurnRFOff()
            End If
        Catch ex As Exception

        End Try
        Try
            mStxE2.Disconnect()
        Catch ex As Exception

        End Try
    End Sub

#Region "Commands (UHF and GM)"
    ''' <summary>
    ''' Asks the reader for its version block. It accepts only a reply whose first chunk is exactly
    ''' 9 bytes: byte 0 and byte 1 form the version, and bytes 2 to 8 are an ASCII reader type. For
    ''' example, first bytes 2 and 5 followed by seven type characters give Version "2.5". Any other
    ''' reply shape leaves mReaderInfo as it was and returns False.
    ''' </summary>
    Public Function UpdateReaderInfo() As Boolean
        UpdateReaderInfo = False
        Dim Cmd As New PxCommand(CommandId.GetReaderVersion)
        Dim Rsp As PxResponse = Nothing

        If TxCmdRxRsp(Cmd, Rsp) Then

            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count > 0 AndAlso Rsp.Data(0).Length = 9 Then
                ' Both fields are reset before they are filled, so no value from an earlier reader
                ' survives into the new one.
                mReaderInfo = Nothing
                'put a period between the major.minor version number
                mReaderInfo.Version = $"{Rsp.Data(0)(0)}.{Rsp.Data(0)(1)}"
                ' Seven characters from offset 2, the same length as the type constants that
                ' CheckReader compares against.
                mReaderInfo.ReaderType = Text.Encoding.ASCII.GetString(Rsp.Data(0), 2, 7)
                UpdateReaderInfo = True
            End If

        End If
    End Function
    ''' <summary>
    ''' Reports only whether a matching acknowledgement came back; any reply data is ignored.
    ''' </summary>
    Public Function ResetReader() As Boolean
        Dim Cmd As New PxCommand(CommandId.ResetReader)
        Dim Rsp As PxResponse = Nothing

        Return TxCmdRxRsp(Cmd, Rsp)
    End Function
    ''' <summary>
    ''' Like TurnRFOff, this only reports whether the reader acknowledged the frame.
    ''' </summary>
    Public Function TurnRFOn() As Boolean
        Dim Cmd As New PxCommand(CommandId.TurnRFOn)
        Dim Rsp As PxResponse = Nothing

        Return TxCmdRxRsp(Cmd, Rsp)
    End Function
    ''' <summary>
    ''' Disconnect calls this before closing the link.
    ''' </summary>
    Public Function TurnRFOff() As Boolean
        Dim Cmd As New PxCommand(CommandId.TurnRFOff)
        Dim Rsp As PxResponse = Nothing

        Return TxCmdRxRsp(Cmd, Rsp)
    End Function

    ''' <summary>
    ''' Power Supply(RF Pulse) high=30 low=0
    ''' </summary>
    Public Function PowerSupplyLevel(ByRef RangeValue As Byte) As Boolean
        PowerSupplyLevel = False

        Dim Cmd As New PxCommand(CommandId.PowerSupplyLevel)
        Dim Rsp As PxResponse = Nothing
        If TxCmdRxRsp(Cmd, Rsp) Then
            ' RangeValue keeps the caller's value unless the reply is exactly one chunk of one
            ' byte.
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length = 1 Then
                RangeValue = Rsp.Data(0)(0)
                Return True
            End If
        End If
    End Function
#End Region

#Region "Standalone Functions"
    ''' <summary>
    ''' Sends the parameter number as a one-byte payload and decodes the reply chunk as ASCII text
    ''' into Value.
    ''' </summary>
    Public Function getStandAloneSettings(ByVal Parameter As Byte, ByRef Value As String) As Boolean
        Dim Cmd As New PxCommand(CommandId.GetGeneralSettings)
        Dim Rsp As PxResponse = Nothing

        Dim bw As New ByteWriter(False)
        bw.Write(Parameter)
        Cmd.SetData(bw.Data)

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length > 0 Then
                ' Parameter 0 is queried, but its reply is not decoded, so Value keeps whatever
                ' the caller passed in.
                If Not Parameter = 0 Then
                    Value = Text.Encoding.ASCII.GetString(Rsp.Data(0), 0, Rsp.Data(0).Length)
                End If
            End If
            ' Set as soon as the exchange succeeds, even when the reply shape check failed and
            ' Value was not written.
            getStandAloneSettings = True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Sends GetId with a single zero byte and reads back one byte as the detected tag type.
    ''' </summary>
    Public Function DetectChipType(ByVal ReturnId As Boolean, ByRef RFTagType As TagType) As Boolean
        DetectChipType = False

        Dim Cmd As New PxCommand(CommandId.GetId)
        Dim Rsp As PxResponse = Nothing

        ' Preset to NoTag, so a failed exchange or an unexpected reply shape still leaves a
        ' defined value for the caller.
        RFTagType = TagType.NoTag
        Dim bw As New ByteWriter(False)
        bw.Write(CByte(0))
        Cmd.SetData(bw.Data)

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length = 1 Then
                ' The single reply byte is converted straight to TagType; values outside the
                ' enumeration are not filtered.
                RFTagType = Rsp.Data(0)(0)
                DetectChipType = True
            End If
        End If
    End Function

#Region "UHF and GM Functions (P101 and P013)"

    ''' <summary>
    ''' Reads the I/O state as one byte. State is written only when the reply is exactly one chunk
    ''' of one byte.
    ''' </summary>
    Public Function GetIO(ByRef State As Byte) As Boolean
        GetIO = False

        Dim Cmd As New PxCommand(CommandId.GetIO)
        Dim Rsp As PxResponse = Nothing

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length = 1 Then
                State = Rsp.Data(0)(0)
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Sends the requested output state, written with ByteWriter's Boolean overload, and reports
    ''' only the acknowledgement.
    ''' </summary>
    Public Function SetIO(ByVal OutPutState As Boolean) As Boolean
        SetIO = False
        Dim Cmd = New PxCommand(CommandId.SetIO)
        Dim Rsp As PxResponse = Nothing

        Dim bw As New ByteWriter(False)
        bw.Write(OutPutState)
        Cmd.SetData(bw.Data)

        Return TxCmdRxRsp(Cmd, Rsp)
    End Function

    'C240 Specific Commands
    Public Function C240ReadTagId(ByRef TagId As UInt64) As Boolean
        C240ReadTagId = False

        Dim Cmd As New PxCommand(CommandId.C240Read)
        Dim Rsp As PxResponse = Nothing

        ' Every C240 method runs only when CheckReader accepts the cached reader type. Otherwise
        ' it records -5, which ErrorMsg reports as a command this reader does not support, and it
        ' sends nothing.
        If Not CheckReader(TagType.C240) Then
            mError = -5
            Return False
        End If


        'C240 ATR not using much...
        Dim bw As New ByteWriter(False)
        ' Payload is control byte 0 followed by a page count of 1. A valid reply is one 8-byte
        ' chunk, read by ByteReader as a single UInt64.
        bw.Write(CByte(0))
        bw.Write(CByte(1))
        Cmd.SetData(bw.Data)

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length = 8 Then
                Dim ByteRdr As New ByteReader(Rsp.Data(0))
                TagId = ByteRdr.ReadUInt64
                Return True
            End If
        End If
    End Function

    '08h  = 0000 1111 Read Block   (shift block 4 left 4 bits to get into upper nibble)
    '         ||||_Page  
    '         |||__ N/A 
    '         ||___ Read ALL bits
    '         |____ N/A
    Public Function C240ReadBlock(ByVal Block As Byte, ByRef BlockData() As UInt64) As Boolean
        C240ReadBlock = False


        Dim Cmd As New PxCommand(CommandId.C240Read)
        Dim Rsp As PxResponse = Nothing

        If Not CheckReader(TagType.C240) Then
            mError = -5
            Return False
        End If
        ' Block 0 is rejected here, so the protection page can be reached only through
        ' C240ReadBlockPage or C240ReadProtection. The check runs after CheckReader, so an
        ' unsupported reader reports -5 before an argument exception can occur.
        If Block < 1 OrElse Block > 7 Then Throw New ArgumentException("Invalid Block", "Block")
        'reads are FASTER on blocks with User Data
        BlockData = Nothing

        Dim bw As New ByteWriter(False)
        ' The block goes into the upper nibble with page nibble 0; for example, Block 5 gives 5 <<
        ' 4 = &H50. The second byte, 4, is the page count, so a valid reply is 32 bytes, four
        ' 8-byte pages.
        bw.Write(CByte(Block << 4 Or 0))
        bw.Write(CByte(4))
        Cmd.SetData(bw.Data)

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length = 32 Then
                Dim br As New ByteReader(Rsp.Data(0))
                ' ReadUInt64Array(4) takes the 32 bytes as four 8-byte values, in the order the
                ' reply gives them.
                BlockData = br.ReadUInt64Array(4)
                Return True
            End If
        End If

    End Function

    '07h 0000 0111 Read Page
    '        ||||_Page  (shift block 4 left 4 bits to get into upper nibble)
    '        |||__ N/A 
    '        ||___ Read ALL bits
    '        |____ N/A
    Public Function C240ReadBlockPage(ByVal Block As Byte, ByVal Page As Byte, ByRef BlockData As UInt64) As Boolean
        C240ReadBlockPage = False

        Dim Cmd As New PxCommand(CommandId.C240Read)
        Dim Rsp As PxResponse = Nothing

        'I'm not going to deal with single byte reads because we need to reverse the byte order
        'this is supported, but a higher level funciton is needed.

        If Not CheckReader(TagType.C240) Then
            mError = -5
            Return False
        End If
        ' Block 0 allows only pages 0 and 1; blocks 1 to 7 allow pages 0 to 3.
        If Block < 0 Or Block > 7 Then Throw New ArgumentException("Invalid Block", "Block")
        If Block = 0 AndAlso (Page = 2 Or Page = 3) Then Throw New ArgumentException("Invalid Page for Block 0")
        If Page < 0 Or Page > 3 Then Throw New ArgumentException("Invalid Page", "Page")
        ' Cleared before sending, so the caller gets 0 whenever the exchange or the reply length
        ' check fails.
        BlockData = 0

        Dim bw As New ByteWriter(False)
        ' The control byte holds the block in the upper nibble plus the page in the lower nibble;
        ' Block 3, Page 2 gives &H30 + 2 = &H32. A length byte of 1 asks for one page, and a valid
        ' reply is exactly 8 bytes.
        bw.Write(CByte(CByte(Block << 4) + Page))
        bw.Write(CByte(1))
        Cmd.SetData(bw.Data)

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 AndAlso Rsp.Data(0).Length = 8 Then
                Dim ByteRdr As New ByteReader(Rsp.Data(0))
                BlockData = ByteRdr.ReadUInt64
                Return True
            End If
        End If
    End Function

    '0Bh 0000 1011 Write Page   (shift block 4 left 4 bits to get into upper nibble AND ADD 8)
    '    ||||_ Page to Write
    '    |||__ Type of Write 
    '    ||___ N/A
    '    |____ Write Operation
    'When we write a block, all 4 pages are written
    Public Function C240WriteBlockPage(ByVal Block As Byte, ByVal Page As Byte, ByVal BlockData As UInt64) As Boolean
        C240WriteBlockPage = False

        Dim Cmd As New PxCommand(CommandId.C240Write)
        Dim Rsp As PxResponse = Nothing

        If Not CheckReader(TagType.C240) Then
            mError = -5
            Return False
        End If
        If Block < 0 Or Block > 7 Then Throw New ArgumentException("Invalid Block", "Block")
        ' On block 0, only page 1 (the protection word) may be written; any other page there
        ' throws before any traffic.
        If Block = 0 AndAlso Page <> 1 Then Throw New ArgumentException("Invalid Page for Block 0")
        If Page < 0 Or Page > 3 Then Throw New ArgumentException("Invalid Page", "Page")

        Dim bw As New ByteWriter(False)
        ' Adding 8 marks the control byte as a write; Block 0, Page 1 gives 0 + 8 + 1 = &H09. The
        ' 64-bit page value follows in ByteWriter's byte order.
        bw.Write(CByte(CByte(Block << 4) + 8 + Page))
        bw.Write(BlockData)
        Cmd.SetData(bw.Data)

        ' Success means only that the reader acknowledged the frame; no read-back is done here.
        Return TxCmdRxRsp(Cmd, Rsp)
    End Function

    Public Function C240CheckPassword(ByVal PasswordToCheck As C240Password, ByVal Password As UInt64) As Boolean
        C240CheckPassword = False

        Dim Cmd As New PxCommand(CommandId.C240Password)
        Dim Rsp As PxResponse = Nothing


        If Not CheckReader(TagType.C240) Then
            mError = -5
            Return False
        End If
        ' Only the two enumerated passwords are accepted; any other value throws before a frame is
        ' sent.
        If PasswordToCheck <> C240Password.Password0 AndAlso PasswordToCheck <> C240Password.Password1 Then Throw New ArgumentException("Invalid C240 Password", "PasswordToCheck")


        Dim bw As New ByteWriter(False)
        ' The control byte is the password's enumeration value plus 8, followed by the 64-bit
        ' password to check.
        bw.Write(CByte(CByte(PasswordToCheck) + 8))
        bw.Write(Password)
        Cmd.SetData(bw.Data)

        ' TxCmdRxRsp already returns False for error replies, so when it succeeds the IsError test
        ' here only confirms that outcome.
        If TxCmdRxRsp(Cmd, Rsp) Then C240CheckPassword = Not Rsp.IsError
    End Function

    ''' <summary>
    ''' This function clears the Access Rights in the TagIT Chip
    ''' </summary>
    Public Function C240ClearAccessRights() As Boolean
        ' A two-step sequence whose order matters: Password1 must pass the Password0 check before
        ' the protection word on block 0 page 1 is overwritten with Password2. A failed check
        ' leaves mError at 250, and a failed write leaves 251; ErrorMsg maps these to the login
        ' and clear-access-rights messages. Both steps inherit the C240 reader-type gate.
        C240ClearAccessRights = False

        'Check Password 1
        C240ClearAccessRights = C240CheckPassword(C240Password.Password0, Password1)
        If C240ClearAccessRights Then
            'Using Page 1, set protection bits (with any password check) to Allow data to be read with Password 1 activated
            C240ClearAccessRights = C240WriteBlockPage(0, 1, Password2)
            If Not C240ClearAccessRights Then mError = 251
        Else
            mError = 250
        End If
    End Function

    ''' <summary>
    ''' The protection word lives in block 0 page 1. Both wrappers go through the page methods, so
    ''' the block 0 page rules and the reader-type check apply.
    ''' </summary>
    Public Function C240ReadProtection(ByRef Protection As UInt64) As Boolean
        Return C240ReadBlockPage(0, 1, Protection)
    End Function

    Public Function C240WriteProtection(ByVal Protection As UInt64) As Boolean
        Return C240WriteBlockPage(0, 1, Protection)
    End Function


#End Region

    ''' <summary>
    ''' Wraps any ISO 15693 request in the reader's ISO15693 command. The payload is one byte of
    ''' reader-side flags (such as waiting for a reply or marking a write), then the ISO flags byte,
    ''' the ISO command id and the command data. All ISO block, DSFID, AFI and system-info methods
    ''' go through here; only the inventory builds its frame by hand.
    ''' </summary>
    Public Function ISOCmdExec(ByVal RequestType As PxISO15693CommandFlags, ByVal ISOCmd As ISO15693Command, ByRef Response As ISO15693Response) As Boolean
        ISOCmdExec = False

        'this command is the same for all UHF chips:  type 0 = ISO15693
        Dim Cmd As New PxCommand(CommandId.ISO15693)
        Dim Rsp As PxResponse = Nothing


        Dim bw As New ByteWriter(False)
        bw.Write(CByte(RequestType))
        bw.Write(CByte(ISOCmd.Flags))
        bw.Write(ISOCmd.CmdId)
        bw.Write(ISOCmd.Data)
        Cmd.SetData(bw.Data)


        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count = 1 Then
                ' The single data chunk is handed to ISO15693Response.TryParse. The tag's own
                ' error flag is not examined here; each caller checks IsError and moves ErrId into
                ' mError.
                Response = ISO15693Response.TryParse(Rsp.Data(0))
                ISOCmdExec = True
            Else
                Rsp.SetData(Rsp.Data)
                ISOCmdExec = False
            End If
        End If
    End Function

    Public Function ISOInventory(ByRef TagList As List(Of TagInfo)) As Boolean
        ISOInventory = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Inventory, ISO15693.CommandId.InventoryCommand)
        TagList = New List(Of TagInfo)

        'The Max Length Time Slot is 16
        Dim bw As New ByteWriter(True)
        ' The inventory request carries one zero byte of data after the command id.
        bw.Write(CByte(0))
        ISOCmd.SetData(bw.Data)

        Dim Cmd As New PxCommand(CommandId.ISO15693)
        Dim Rsp As PxResponse = Nothing
        bw = New ByteWriter(False)
        ' Reader flag byte 4 is written as a literal rather than a PxISO15693CommandFlags value.
        ' The frame is built here instead of through ISOCmdExec because the reply holds one chunk
        ' per tag, and ISOCmdExec accepts only a single chunk.
        bw.Write(CByte(4))
        bw.Write(CByte(ISOCmd.Flags))
        bw.Write(ISOCmd.CmdId)
        bw.Write(ISOCmd.Data)

        Cmd.SetData(bw.Data)


        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count > 0 Then
                'the Returned Array is made up of 14 byte arrays
                For Each Buff In Rsp.Data
                    ' A record is kept only when the low nibble of its first byte is zero; other
                    ' records are skipped. Byte 1 is the info flag, byte 2 the DSFID, and bytes 3
                    ' to 10 the UID, read by BitConverter in the machine's byte order.
                    If ((Buff(0) And &HF) = 0) Then
                        Dim TI As New TagInfo
                        TI.InformationFlag = CType(Buff(1), InfoFlag)
                        TI.DSFID = CType(Buff(2), Byte)
                        TI.UID = BitConverter.ToUInt64(Buff, 3)
                        TagList.Add(TI)
                    End If
                Next
                ' True whenever at least one chunk arrived, even if every record was filtered out.
                ' With no chunks, the result is False and TagList is an empty list.
                ISOInventory = True
            Else
                'No Tags in the Field
            End If
        End If

    End Function

    ''' <summary>
    ''' Reduces the TagInfo list to UIDs. TagList is replaced only when tags were found; with none,
    ''' the caller's list is left as it was and False is returned.
    ''' </summary>
    Public Function ISOInventory(ByRef TagList As List(Of UInt64)) As Boolean
        ISOInventory = False

        Dim TagInfoList As New List(Of TagInfo)
        If ISOInventory(TagInfoList) Then
            If TagInfoList IsNot Nothing AndAlso TagInfoList.Count > 0 Then
                TagList = New List(Of System.UInt64)
                For Each TI In TagInfoList
                    TagList.Add(TI.UID)
                Next
                ISOInventory = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the Select flag and no UID, so the request goes to the tag currently in the ISO
    ''' selected state. The request carries no data.
    ''' </summary>
    Public Function ISOGetSystemInfo(ByRef ISOTagInfo As TagInfo) As Boolean
        ISOGetSystemInfo = False

        'The Get System Info command is Data Free
        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.GetSystemInfo)
        Dim ISOResp As ISO15693Response = Nothing
        ISOTagInfo = Nothing

        If Me.ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If Not ISOResp.IsError Then
                ' Returns True once the tag reports no error, even if TagInfo.TryParse cannot
                ' build a TagInfo and ISOTagInfo stays Nothing.
                ISOTagInfo = TagInfo.TryParse(ISOResp)
                Return True
            Else
                ' A tag-level failure stores the ISO error id in mError. Read it through
                ' LastISOStatusMessage, not LastStatusMessage, because the two tables give the
                ' same numbers different meanings.
                mError = ISOResp.ErrId
            End If
        End If
    End Function

    ''' <summary>
    ''' Addressed form: the UID comes first, then the first block number and the count minus one,
    ''' the way ISO 15693 encodes block counts.
    ''' </summary>
    Public Function ISOGetMultipleBlockSecurityStatus(ByVal UID As UInt64, ByVal FirstBlockNumber As Byte, ByVal NumberOfBlocks As Byte, ByRef BlockStatus() As Byte) As Boolean
        ISOGetMultipleBlockSecurityStatus = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.GetBlockSecurityStatus)
        Dim ISOResp As ISO15693Response = Nothing

        If NumberOfBlocks = 0 Then Throw New ArgumentException("Invalid Number of Blocks", "NumberOfBlocks")
        ' CInt keeps the sum from overflowing Byte, so a bad range throws an ArgumentException
        ' instead; for example, 250 + 10 = 260 is rejected.
        If CInt(FirstBlockNumber) + NumberOfBlocks > 255 Then Throw New ArgumentException("Invalid Combination of First Block and Number of Blocks", "FirstBlock, NumberOfBlocks")
        BlockStatus = Nothing

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(FirstBlockNumber)
        bw.Write(CByte(NumberOfBlocks - 1))
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            ElseIf ISOResp.Data IsNot Nothing AndAlso ISOResp.Data.Length = NumberOfBlocks + 6 Then
                ReDim BlockStatus(NumberOfBlocks - 1)
                Array.Copy(ISOResp.Data, 6, BlockStatus, 0, NumberOfBlocks)
                ' The whole array is reversed, so BlockStatus(0) is the status of the last block
                ' read. For 3 blocks starting at block 10, element 0 holds block 12.
                Array.Reverse(BlockStatus)
                ISOGetMultipleBlockSecurityStatus = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Same as the addressed overload, but with no UID; it relies on the Select flag to reach the
    ''' selected tag.
    ''' </summary>
    Public Function ISOGetMultipleBlockSecurityStatus(ByVal FirstBlockNumber As Byte, ByVal NumberOfBlocks As Byte, ByRef BlockStatus() As Byte) As Boolean
        ISOGetMultipleBlockSecurityStatus = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.GetBlockSecurityStatus)
        Dim ISOResp As ISO15693Response = Nothing

        If NumberOfBlocks = 0 Then Throw New ArgumentException("Invalid Number of Blocks", "NumberOfBlocks")
        If CInt(FirstBlockNumber) + NumberOfBlocks > 255 Then Throw New ArgumentException("Invalid Combination of First Block and Number of Blocks", "FirstBlock, NumberOfBlocks")
        BlockStatus = Nothing

        Dim bw As New ByteWriter(True)
        bw.Write(FirstBlockNumber)
        bw.Write(CByte(NumberOfBlocks - 1))
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            ElseIf ISOResp.Data IsNot Nothing AndAlso ISOResp.Data.Length = NumberOfBlocks + 6 Then
                ReDim BlockStatus(NumberOfBlocks - 1)
                Array.Copy(ISOResp.Data, 6, BlockStatus, 0, NumberOfBlocks)
                Array.Reverse(BlockStatus)
                ISOGetMultipleBlockSecurityStatus = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Lock requests carry the WriteRequest reader flag as well as WaitReply. The ISO Option flag
    ''' is added only when WriteOptionFlag is set.
    ''' </summary>
    Public Function ISOLockBlock(ByVal UID As UInt64, ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOLockBlock = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.LockBlock)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(BlockNumber)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Unaddressed form: only the block number is sent, and the selected tag is the target.
    ''' </summary>
    Public Function ISOLockBlock(ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOLockBlock = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.LockBlock)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        Dim bw As New ByteWriter(True)
        bw.Write(BlockNumber)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' BlockSize must be supplied because the reply length is checked against it. A mismatch
    ''' returns False without touching mError, and BlockData stays Nothing.
    ''' </summary>
    Public Function ISOReadSingleBlock(ByVal UID As UInt64, ByVal BlockNumber As Byte, ByRef BlockData() As Byte, ByVal BlockSize As Byte) As Boolean
        ISOReadSingleBlock = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.ReadSingleBlock)
        Dim ISOResp As ISO15693Response = Nothing
        BlockData = Nothing

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(BlockNumber)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            ElseIf ISOResp.Data IsNot Nothing AndAlso ISOResp.Data.Length = BlockSize Then
                ReDim BlockData(BlockSize - 1)
                Array.Copy(ISOResp.Data, BlockData, BlockSize)
                ' Single-block data is reversed byte by byte; for a 4-byte block, a reply A B C D
                ' is returned as D C B A.
                Array.Reverse(BlockData)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Unaddressed form of the single-block read, with the same length check and byte reversal.
    ''' </summary>
    Public Function ISOReadSingleBlock(ByVal BlockNumber As Byte, ByRef BlockData() As Byte, ByVal BlockSize As Byte) As Boolean
        ISOReadSingleBlock = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.ReadSingleBlock)
        Dim ISOResp As ISO15693Response = Nothing
        BlockData = Nothing

        Dim bw As New ByteWriter(True)
        bw.Write(BlockNumber)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            ElseIf ISOResp.Data IsNot Nothing AndAlso ISOResp.Data.Length = BlockSize Then
                ReDim BlockData(BlockSize - 1)
                Array.Copy(ISOResp.Data, BlockData, BlockSize)
                Array.Reverse(BlockData)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' The reply must be exactly NumBlocks times BlockSize bytes, and it is copied as received,
    ''' without the reversal that single-block reads apply.
    ''' </summary>
    Public Function ISOReadMultipleBlocks(ByVal UID As UInt64, ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByRef BlockData() As Byte, ByVal BlockSize As Byte) As Boolean
        ISOReadMultipleBlocks = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.ReadMultipleBlocks)
        Dim ISOResp As ISO15693Response = Nothing
        BlockData = Nothing

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(FirstBlock)
        ' Blocks are encoded as count minus one; a NumBlocks of 0 makes CByte(-1) throw an
        ' OverflowException.
        bw.Write(CByte(NumBlocks - 1))
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            ElseIf ISOResp.Data IsNot Nothing AndAlso ISOResp.Data.Length = NumBlocks * BlockSize Then
                ReDim BlockData(NumBlocks * BlockSize - 1)
                Array.Copy(ISOResp.Data, BlockData, NumBlocks * BlockSize)

                ' We didn't accept the reverse in multiple block read
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Unaddressed form of the multi-block read, with the same length rule and no byte reversal.
    ''' </summary>
    Public Function ISOReadMultipleBlocks(ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByRef BlockData() As Byte, ByVal BlockSize As Byte) As Boolean
        ISOReadMultipleBlocks = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.ReadMultipleBlocks)
        Dim ISOResp As ISO15693Response = Nothing
        BlockData = Nothing

        Dim bw As New ByteWriter(True)
        bw.Write(FirstBlock)
        bw.Write(CByte(NumBlocks - 1))
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            ElseIf ISOResp.Data IsNot Nothing AndAlso ISOResp.Data.Length = NumBlocks * BlockSize Then
                ReDim BlockData(NumBlocks * BlockSize - 1)
                Array.Copy(ISOResp.Data, BlockData, NumBlocks * BlockSize)

                ' We didn't accept the reverse in multiple block read
                Return True
            End If
        End If
    End Function


    Public Function ISOWriteSingleBlock(ByVal UID As UInt64, ByVal Block As Byte, ByVal BlockData() As Byte, ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOWriteSingleBlock = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.WriteSingleBlock)
        Dim ISOResp As ISO15693Response = Nothing

        ' ReDim Preserve trims or zero-pads the data to exactly BlockSize bytes. It acts on the
        ' local copy of the array reference, so the caller's array keeps its size.
        ReDim Preserve BlockData(BlockSize - 1)

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(Block)
        bw.Write(BlockData)

        If WriteOptionFlag Then
            ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option
            ' With the Option flag set, an extra byte &H20 is appended after the block data.
            bw.Write(CByte(&H20))
        End If
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Unaddressed form of the single-block write; it pads or trims the data the same way and
    ''' targets the selected tag.
    ''' </summary>
    Public Function ISOWriteSingleBlock(ByVal Block As Byte, ByVal BlockData() As Byte, ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOWriteSingleBlock = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.WriteSingleBlock)
        Dim ISOResp As ISO15693Response = Nothing

        ReDim Preserve BlockData(BlockSize - 1)

        Dim bw As New ByteWriter(True)
        bw.Write(Block)
        bw.Write(BlockData)

        If WriteOptionFlag Then
            ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option
            bw.Write(CByte(&H20))
        End If
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Pads or trims the data to NumberofBlocks times BlockSize bytes, computed in Integer so the
    ''' product cannot overflow Byte; 3 blocks of 4 bytes give a 12-byte buffer.
    ''' </summary>
    Private Function ISOWriteMultipleBlocks(ByVal UID As UInt64, ByVal FirstBlockNumber As Byte, ByVal NumberofBlocks As Byte, ByVal BlockData() As Byte, ByVal WriteOptionFlag As Boolean, ByVal BlockSize As Byte) As Boolean
        ISOWriteMultipleBlocks = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.WriteMultipleBlocks)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option
        ReDim Preserve BlockData(CInt(NumberofBlocks) * BlockSize - 1)

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(FirstBlockNumber)
        bw.Write(CByte(NumberofBlocks - 1))
        bw.Write(BlockData)
        ISOCmd.SetData(bw.Data)

        ' Returns ISOCmdExec's result directly, so a tag-level error reply still yields True here
        ' and does not set mError, unlike the public write methods.
        Return ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp)
    End Function

    ''' <summary>
    ''' Splits a large read into ISOReadMultipleBlocks requests of at most 72 bytes each and joins
    ''' the chunks into one array.
    ''' </summary>
    Public Function ISOReadTagBuffer(ByVal UID As UInt64, ByVal StartBlock As Byte, ByVal BlocksToRead As Byte, ByRef BlockData() As Byte, Optional ByVal BlockSize As Byte = &H4) As Boolean
        BlockData = Nothing
        ' Blocks per request, using integer division; with 4-byte blocks, 72 \ 4 = 18, and with
        ' 8-byte blocks it is 9.
        Dim BufferSize As Integer = 72 \ BlockSize
        Dim MyData((BlocksToRead * BlockSize) - 1) As Byte
        Dim LastBlock As Integer = StartBlock + BlocksToRead - 1
        Dim i As Integer

        For i = StartBlock To LastBlock Step BufferSize
            Dim BlocksThisRead As Integer = BufferSize
            ' The last request is shortened to fit. For example, StartBlock 0 with 40 blocks of 4
            ' bytes reads 18, 18 and 4 blocks starting at 0, 18 and 36, because 36 + 17 exceeds
            ' LastBlock 39.
            If i + BufferSize - 1 > LastBlock Then BlocksThisRead = (LastBlock - i) + 1

            ' This buffer only sizes the call; ISOReadMultipleBlocks takes BlockData ByRef and
            ' replaces it with its own array.
            Dim BlockBuff(BlocksThisRead * BlockSize - 1) As Byte
            ' Any failed request aborts the whole read, and BlockData stays Nothing even if
            ' earlier requests succeeded.
            If Not ISOReadMultipleBlocks(UID, CByte(i), CByte(BlocksThisRead), BlockBuff, BlockSize) Then Return False

            ' Each chunk lands at its byte offset from StartBlock; with 4-byte blocks, the request
            ' starting at block 18 fills bytes 72 onward.
            Dim StartIndex As Integer = (i - StartBlock) * BlockSize
            Array.Copy(BlockBuff, 0, MyData, StartIndex, BlockBuff.Length)
        Next

        BlockData = MyData
        Return True
    End Function
    ''' <summary>
    ''' Unaddressed form of the chunked read; the splitting and offsets are the same as in the UID
    ''' overload.
    ''' </summary>
    Public Function ISOReadTagBuffer(ByVal StartBlock As Byte, ByVal BlocksToRead As Byte, ByRef BlockData() As Byte, Optional ByVal BlockSize As Byte = &H4) As Boolean
        BlockData = Nothing
        Dim BufferSize As Integer = 72 \ BlockSize
        Dim MyData((BlocksToRead * BlockSize) - 1) As Byte
        Dim LastBlock As Integer = StartBlock + BlocksToRead - 1
        Dim i As Integer

        For i = StartBlock To LastBlock Step BufferSize
            Dim BlocksThisRead As Integer = BufferSize
            If i + BufferSize - 1 > LastBlock Then BlocksThisRead = (LastBlock - i) + 1

            Dim BlockBuff(BlocksThisRead * BlockSize - 1) As Byte
            If Not ISOReadMultipleBlocks(CByte(i), CByte(BlocksThisRead), BlockBuff, BlockSize) Then Return False

            Dim StartIndex As Integer = (i - StartBlock) * BlockSize
            Array.Copy(BlockBuff, 0, MyData, StartIndex, BlockBuff.Length)
        Next

        BlockData = MyData
        Return True
    End Function
    ''' <summary>
    ''' Writes the blocks one at a time with ISOWriteSingleBlock, taking BlockSize bytes per block
    ''' from the caller's data after it has been padded or trimmed to BlocksToWrite times BlockSize.
    ''' </summary>
    Public Function ISOWriteTagBuffer(ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData() As Byte, ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Dim MyArrIndex As Integer = 0
        ' One block buffer is reused and overwritten on every pass.
        Dim MyBlockSize(BlockSize - 1) As Byte

        ReDim Preserve BlockData((BlocksToWrite * BlockSize) - 1)


        ' The range reaches one past the last block; the byte-count test at the bottom of the loop
        ' ends it after BlocksToWrite writes. With 3 blocks of 4 bytes, it stops once 12 bytes are
        ' used, after writing block StartBlock + 2.
        For i As Integer = StartBlock To StartBlock + BlocksToWrite
            Array.Copy(BlockData, MyArrIndex, MyBlockSize, 0, BlockSize)
            MyArrIndex += BlockSize

            ' A failed block stops the loop. Blocks written earlier stay written, and mError holds
            ' the failing block's status.
            If Not ISOWriteSingleBlock(CByte(i), MyBlockSize, BlockSize, WriteOptionFlag) Then Return False

            If MyArrIndex >= BlocksToWrite * BlockSize Then Exit For
        Next

        Return True
    End Function

    ''' <summary>
    ''' Addressed form of the block-by-block write; it has the same loop and stop rule, with every
    ''' block sent to the given UID.
    ''' </summary>
    Public Function ISOWriteTagBuffer(ByVal UID As UInt64, ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData() As Byte, ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Dim MyArrIndex As Integer = 0
        Dim MyBlockSize(BlockSize - 1) As Byte

        ReDim Preserve BlockData((BlocksToWrite * BlockSize) - 1)


        For i As Integer = StartBlock To StartBlock + BlocksToWrite
            Array.Copy(BlockData, MyArrIndex, MyBlockSize, 0, BlockSize)
            MyArrIndex += BlockSize

            If Not ISOWriteSingleBlock(UID, CByte(i), MyBlockSize, BlockSize, WriteOptionFlag) Then Return False

            If MyArrIndex >= BlocksToWrite * BlockSize Then Exit For
        Next

        Return True
    End Function


    ''' <summary>
    ''' Sends the UID followed by the new DSFID byte. The request is marked as a write, and the ISO
    ''' Option flag is added on request.
    ''' </summary>
    Public Function ISOWriteDSFID(ByVal UID As UInt64, ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOWriteDSFID = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.WriteDSFID)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(DSFID)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Unaddressed form; only the DSFID byte is sent, to the selected tag.
    ''' </summary>
    Public Function ISOWriteDSFID(ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOWriteDSFID = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.WriteDSFID)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        Dim bw As New ByteWriter(True)
        bw.Write(DSFID)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Sends only the UID as data; the lock takes no other arguments.
    ''' </summary>
    Public Function ISOLockDSFID(ByVal UID As UInt64, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOLockDSFID = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.LockDSFID)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If

    End Function
    ''' <summary>
    ''' Sends no data at all, so the selected tag is locked from the request flags alone.
    ''' </summary>
    Public Function ISOLockDSFID(ByVal WriteOptionFlag As Boolean) As Boolean
        ISOLockDSFID = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.LockDSFID)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Sends the UID followed by the new AFI byte, with the same write and option flag handling as
    ''' the DSFID write.
    ''' </summary>
    Public Function ISOWriteAFI(ByVal UID As UInt64, ByVal AFI As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOWriteAFI = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.WriteAFI)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option
        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        bw.Write(AFI)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Unaddressed form; only the AFI byte is sent, to the selected tag.
    ''' </summary>
    Public Function ISOWriteAFI(ByVal AFI As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOWriteAFI = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.WriteAFI)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option
        Dim bw As New ByteWriter(True)
        bw.Write(AFI)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Sends only the UID as data; a tag error is copied into mError as an ISO error id.
    ''' </summary>
    Public Function ISOLockAFI(ByVal UID As UInt64, ByVal WriteOptionFlag As Boolean) As Boolean
        ISOLockAFI = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Addressed Or RequestFlags.Select, ISO15693.CommandId.LockAFI)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        Dim bw As New ByteWriter(True)
        bw.Write(UID)
        ISOCmd.SetData(bw.Data)

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Sends no data, so the selected tag is locked from the request flags alone.
    ''' </summary>
    Public Function ISOLockAFI(ByVal WriteOptionFlag As Boolean) As Boolean
        ISOLockAFI = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Select, ISO15693.CommandId.LockAFI)
        Dim ISOResp As ISO15693Response = Nothing

        If WriteOptionFlag Then ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Option

        If ISOCmdExec(PxISO15693CommandFlags.WaitReply Or PxISO15693CommandFlags.WriteRequest, ISOCmd, ISOResp) Then
            If ISOResp.IsError Then
                mError = ISOResp.ErrId
            Else
                Return True
            End If
        End If
    End Function

#Region "Tag-it Specific Commands"

    ''' <summary>
    ''' Checks every argument before sending, so bad values throw instead of reaching the reader. It
    ''' then sends a payload of two zero bytes followed by the family code, application number, time
    ''' slots, block count minus one, first block, round limit and chip limit.
    ''' </summary>
    Public Function C270Inventory(ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByVal NumTimeSlots As Byte, ByVal NumBlocks As Byte, ByVal FirstBlock As Byte, ByVal MaxRound As Byte, ByVal MaxChips As Byte, ByRef C270Tags As List(Of UInt64)) As Boolean
        C270Inventory = False

        Dim Cmd As New PxCommand(CommandId.C270Inventory)
        Dim Rsp As PxResponse = Nothing
        ' C270Tags stays Nothing unless the exchange succeeds.
        C270Tags = Nothing

        ' The slot count must be 1 or a power of two from 4 to 128; 2 is rejected.
        If Not (NumTimeSlots = 1 OrElse NumTimeSlots = 4 OrElse NumTimeSlots = 8 OrElse NumTimeSlots = 16 OrElse NumTimeSlots = 32 OrElse NumTimeSlots = 64 OrElse NumTimeSlots = 128) Then
            Throw New ArgumentOutOfRangeException("NumTimeSlots", "Invalid Number of Time Slots: " & vbCrLf & _
                                                    "Must be 1,4,8,16,32,64, or 128")
        End If

        ' The round and chip limits are capped at 63, the largest value that fits in six bits.
        If MaxRound > 63 Then Throw New ArgumentOutOfRangeException("MaxRound", "Invalid Maximum Round: Cannot be greater than 0x3F")
        If MaxChips > 63 Then Throw New ArgumentOutOfRangeException("MaxChips", "Invalid Maximum Chips: Cannot be greater than 0x3F")
        ' The blocks to read must end by block 15; First 2 with Count 14 gives 2 + 14 - 1 = 15 and
        ' passes, while Count 15 fails.
        If NumBlocks + FirstBlock - 1 > 15 Then Throw New ArgumentException("First Block and Number of Blocks to Read must follow the rule: Fb + Nb - 1 <= 15")

        Dim bw As New ByteWriter(False)
        bw.Write(CByte(0))  'Delimiter
        bw.Write(CByte(0))  'Command Code
        '(0xFF	- Global/System EPC, 0x00	- Functional)
        bw.Write(FamilyCode)
        bw.Write(ApplicationNumber)
        bw.Write(NumTimeSlots)
        bw.Write(CByte(NumBlocks - 1))
        bw.Write(FirstBlock)
        bw.Write(MaxRound)
        bw.Write(MaxChips)
        Cmd.SetData(bw.Data)

        If TxCmdRxRsp(Cmd, Rsp) Then
            If Rsp.IsError Then
                mError = CByte(Rsp.ErrId)
            Else
                C270Tags = New List(Of UInt64)
                If Rsp.Data IsNot Nothing AndAlso Rsp.Data.Count > 0 Then
                    Dim LastChunk As Boolean = False
                    Dim Index As Integer = 0
                    For Each buff In Rsp.Data

                    Next
                    ' True only when at least one reply chunk arrived.
                    C270Inventory = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Convenience overload that uses functional code 0, application 0, 8 time slots, 2 blocks
    ''' starting at block 0, at most 3 rounds and at most 8 chips.
    ''' </summary>
    Public Function C270Inventory(ByRef C270Tags As List(Of UInt64)) As Boolean
        Const FUNC_CODE As Byte = &H0
        'Default to Functional Code

        Return C270Inventory(FUNC_CODE, 0, 8, 2, 0, 3, 8, C270Tags)
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' All three must hold: the protocol object exists, its link is up, and the reader query at
    ''' connect time succeeded.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            If mStxE2 Is Nothing OrElse Not mStxE2.IsConnected OrElse Not mConnectionStatus Then
                Return False
            Else
                Return True
            End If

        End Get
    End Property

    ''' <summary>
    ''' Raw mError; its meaning depends on the last call: reader codes for frame-level commands, ISO
    ''' error ids after a tag-level ISO failure.
    ''' </summary>
    Public ReadOnly Property LastStatusCode() As Integer
        Get
            Return mError
        End Get
    End Property

    ''' <summary>
    ''' Looks up mError in the reader code table, so use it after non-ISO commands or after link
    ''' failures.
    ''' </summary>
    ReadOnly Property LastStatusMessage() As String
        Get
            Return ErrorMsg(mError)
        End Get
    End Property

    ''' <summary>
    ''' Reads the same code against the ISO table. The tables overlap, so 15 means Buffer Full here
    ''' but No Chip to Scan in LastStatusMessage.
    ''' </summary>
    Public ReadOnly Property LastISOStatusMessage() As String
        Get
            Return ISOErrorMsg(mError)
        End Get
    End Property

    ''' <summary>
    ''' Returns the placeholder "0.0" while disconnected instead of the version from an earlier
    ''' connection.
    ''' </summary>
    Public ReadOnly Property FirmWareVersion() As String
        Get
            If Not IsConnected Then Return "0.0"
            Return mReaderInfo.Version
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string while disconnected; otherwise the seven-character type from the
    ''' version reply.
    ''' </summary>
    Public ReadOnly Property ReaderIdentification() As String
        Get
            If Not IsConnected Then Return ""
            Return mReaderInfo.ReaderType
        End Get
    End Property

    ''' <summary>
    ''' Negative codes come from this class (-1 and -2 from TxCmdRxRsp, -5 from the C240 reader
    ''' check), 250 and 251 from C240ClearAccessRights, and the rest from reader replies. Any code
    ''' not listed falls through to a message that includes the number.
    ''' </summary>
    Private Shared ReadOnly Property ErrorMsg(ByVal ErrCode As Integer) As String
        Get
            Select Case ErrCode
                Case 0
                    Return "Ok"
                Case -1
                    Return "Unable To Communicate With The Tag Reader.  Check Power As Well As All Cables."
                Case -2
                    Return "Unable To Communicate With The Tag Reader.  Check Power As Well As All Cables."
                Case -3
                    Return "Failed CRC-16 check"
                Case -4
                    Return "Invalid Buffer Size. Must Use Buffer Size Of 223."
                Case -5
                    Return "Command Not Supported by This Reader"
                Case -7
                    Return "Invalid Parameter"
                Case -8
                    Return "General Reader System Error"
                Case 1
                    Return "RFID Reader Is Not Active!!!" & vbLf & vbLf & "Please Call The Function OpenReader"
                Case 2
                    Return "No TagIT ChipAddress!!!" & vbLf & vbLf & "A TagIT Chip MUST Be Scanned To Write Data"
                Case 55
                    Return "COM Port Already Is In Use. Stop Active Sync."
                Case 128
                    Return "Unknown Tag"
                Case 129
                    Return "Incorrect Number Of Pages!"
                Case 130
                    Return "Invalid Number of Pages and/or Number of Blocks"
                Case 131
                    Return "Incompatible Number Of Pages To Be Returned With The Origin"
                Case 133
                    Return "Either Password 0 or 1"
                Case 134
                    Return "Incorrect Chip Configuration for this Command"
                Case 135
                    Return "Synchronization Time Out: RF Is Not Turned On!"
                Case 136
                    Return "RF is NOT On"
                Case 138
                    Return "Standalone Mode Command Setting Error"
                Case 139
                    Return "Standalone Mode IO Setting Error"
                Case 140
                    Return "Command Failed Because The EEPROM Is Faulty"
                Case 141
                    Return "RF is in LOW Power"
                Case 142
                    Return "Command Not Allowed in a Network Configuration"
                Case 15
                    Return "No Chip to Scan"
                Case 150
                    Return "No Pins Allocated!"
                Case 160
                    Return "Unknown Command"
                Case 162
                    Return "Incorrect Setup"
                Case 163
                    Return "Impossible In Trigger Mode"
                Case 164
                    Return "Incorrect Number of Data"
                Case 171
                    Return "Missing LED Control Operand Field"
                Case 175
                    Return "EEPROM Failure"
                Case 192
                    Return "Non Valid Tag ATR: Memory Size Bits ms[2..0] Not Supported!"
                Case 193
                    Return "No Tag Detected"
                Case 194
                    Return "2 To Miller Period Superior To The Maximum Value"
                Case 195
                    Return "2 To Miller Period Superior To The Minimum Value"
                Case 196
                    Return "No Chip Found In The Field"
                Case 197
                    Return "Can NOT Read the Chip"
                Case 198
                    Return "Frame Disappeared"
                Case 199
                    Return "Incorrect Password"
                Case 200
                    Return "Error with Write Checking"
                Case 201
                    Return "Impossible to Write Data in Block 7 Page 3 (C240)"
                Case 202
                    Return "Locked Access or Temporary Inhibition Chip (C240)"
                Case 203
                    Return "Error in Temporary Inhibition Wake Up (C240)"
                Case 204
                    Return "Collision"
                Case 205
                    Return "Impossible Read After Write"
                Case 206
                    Return "Incorrect Location Number (C270)"
                Case 208
                    Return "Tag-IT™ Command Unavailable"
                Case 209
                    Return "Tag-IT™ Block Can NOT be Accessed"
                Case 210
                    Return "Tag-IT™ Block is Write Protected"
                Case 211
                    Return "Failure During Tag-IT™ Block Lock"
                Case 224
                    Return "Too Many C220 Chips in the Field to Write"
                Case 227
                    Return "Failed Security Check"
                Case 250
                    Return "Login Failed!"
                Case 251
                    Return "Clear Access Rights Failed!"
                Case 252
                    Return "TagIT Get Chip Version Command Failed"
                Case 301
                    Return "Incorrect Read Type For This Chip - Must Be 1 or 2"
                Case 302
                    Return "Not All Time Slot Blocks Were Written"
                Case 998
                    Return "Invalid COM Port"
                Case 999
                    Return "Failed Security Check"
                Case Else
                    Return String.Format("Unknown SRAD Error Code: {0}", ErrCode)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Table for the ErrId of an ISO15693Response, as stored by the ISO methods; unlisted values
    ''' are returned with their number.
    ''' </summary>
    Private Shared ReadOnly Property ISOErrorMsg(ByVal ErrorCode As Integer) As String
        Get
            Select Case ErrorCode
                Case 0
                    Return "Success"
                Case 1
                    Return "No Tag"
                Case 2
                    Return "Chip Collision"
                Case 4
                    Return "Bad Framing"
                Case 8
                    Return "Bad CRC"
                Case 15
                    Return "Buffer Full"
                Case Else
                    Return "Unkown ISO Error Code: " & CStr(ErrorCode)
            End Select
        End Get
    End Property

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' The one path for every reader frame: send, wait for a single reply, and classify it. Success
    ''' needs a reply without the error flag whose ErrId, taken as a byte, equals the command's
    ''' FrameId; a reply that does not match gives -9. Any exception while sending or receiving is
    ''' caught and reported as False.
    ''' </summary>
    Private Function TxCmdRxRsp(ByVal Cmd As PxCommand, ByRef Rsp As PxResponse) As Boolean
        ' Throws rather than returning False, so callers must connect first. Only the link state
        ' is checked, which lets UpdateReaderInfo run while mConnectionStatus is still False.
        If Not mStxE2.IsConnected Then
            Throw New InvalidOperationException("Reader is Not Connected")
        End If

        Dim Status As Boolean = False
        ' Cleared first, so a caller never sees a reply left over from an earlier call.
        Rsp = Nothing
        ' Any exception thrown while sending or receiving is caught here and the method returns
        ' False. mError is set to -1 on that path, reporting that the reader could not be reached.
        Try
            DebugPrintPxPayload("Tx", Cmd)
            If mStxE2.TxCommand(Cmd) Then
                ' When TryCreate yields Nothing for the received frame, the method reports -1, the
                ' same as a failed link.
                Rsp = PxResponse.TryCreate(mStxE2.RxResponse(Me.CMD_RESPONSE_TIME_OUT))
                If Rsp IsNot Nothing Then
                    DebugPrintPxPayload("Rx", Rsp)
                    If Not Rsp.IsError Then
                        If CByte(Rsp.ErrId) = Cmd.FrameId Then
                            mError = 0
                            Status = True
                        Else
                            mError = -9
                        End If
                    Else
                        ' The error reply's ErrId is stored, narrowed to a byte, and ErrorMsg
                        ' looks that value up.
                        mError = CByte(Rsp.ErrId)
                    End If
                Else
                    mError = -1 'C003 No Connection
                End If
            Else
                ' -2 means the frame could not be sent, so no reply was awaited.
                mError = -2  'HL Command Tx Failed
            End If
        Catch ex As Exception
            mError = -1
        End Try
        Return Status
    End Function

    Private Shared Sub DebugPrintPxPayload(ByVal Label As String, ByVal Frame As StxE2Frame)
    End Sub

    'The P101 can use multiple families of chips.  This subroutine check to be sure we are using the right chip for
    'This chip type.
    Private Function CheckReader(ByVal TType As TagType) As Boolean
        ' C240 and C210 need the P101_TEXTILE type, and C220 and C320 the P101_LIBRARY type. C270
        ' needs any type other than P101_LIBRARY, and every other tag type is treated as ISO and
        ' always passes. When a family's type does not match, control falls out of the Select and
        ' the function returns its default, False.
        Select Case TType
            Case TagType.C240, TagType.C210
                If mReaderInfo.ReaderType = P101_TEXTILE Then Return True
            Case TagType.C220, TagType.C320
                If mReaderInfo.ReaderType = P101_LIBRARY Then Return True
            Case TagType.C270
                If Not mReaderInfo.ReaderType = P101_LIBRARY Then Return True
            Case Else
                'ISO
                Return True
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Filled only by UpdateReaderInfo. It is a value type, so assigning Nothing resets both
    ''' strings to Nothing.
    ''' </summary>
    Private Structure ReaderID
        Public ReaderType As String
        Public Version As String
    End Structure
End Class
End Namespace
