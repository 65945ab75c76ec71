' Drives an S00x RFID reader over an StxE2 link. Each public operation packs its parameters into
' an S002Command, sends it through TxCmdRxRsp, and unpacks the matching S002Response into ByRef
' outputs, returning True on success. ISO 15693 tag operations add a second layer: they build an
' ISO15693Command, and ISOCmdExec wraps its flags, command id and data inside an SA40 reader
' command and parses the tag's reply. Connect must run first, because it opens the link and calls
' UpdateReaderInfo, and the reader family and model string that call stores drive IsConnected,
' CheckReader and the version properties. Status codes from the transport, the reader and the tags
' all land in the shared mError field, which LastStatusCode, LastStatusMessage and
' LastISOCMDStatusMessage report after a call returns.
Imports System.Text
Imports System.IO.Ports
Imports RenleTro.Utility
Imports RenleTro.Communications
Imports RenleTro.RFID.ISO15693

Namespace S002

    ''' <summary>
    ''' TxCmdRxRsp sends one command and then blocks for one reply, so calls on an instance run as
    ''' strictly sequential exchanges. They share mError, TT and mReaderInfo, so the status and tag
    ''' type read after a call belong to the most recent exchange, whichever method made it.
    ''' </summary>
    Public Class S002Comm

        ''' <summary>
        ''' Used by the serial Connect overload when no rate is given, and as the starting value of
        ''' mBaudRate. The serial link is always opened with no parity, 8 data bits and one stop
        ''' bit, so only the rate can vary.
        ''' </summary>
        Public Const DEFAULT_BAUD_RATE As Integer = 38400

#Region "Constants"

        'Reader Type returned from Reader Version Command With Length > 3
        Private Const S001_STANDARD = "LF"
        Private Const S001_R2 = "LF10149-S01R2"
        Private Const S002_READER = "LF10149"
        ''' <summary>
        ''' The S003 model strings are compared for exact string equality with
        ''' mReaderInfo.ReaderType, which UpdateReaderInfo decodes as ASCII from the SA96 reply.
        ''' CheckReader uses them to refuse commands that a given S003 model does not offer.
        ''' </summary>
        Private Const S003_STANDARD = "LF11662"
        Private Const S003_LIBRARY = "LF11501"
        Private Const S003_PRINTER = "LF11663"

        Private Const SRADBUFFERSIZE As Integer = 256
        Private Const MAXTAGITBLOCKSIZE As Integer = 64
        Private Const MAXTAGITBLOCK As Integer = 4

        ''' <summary>
        ''' The non-zero local codes are all negative. This keeps them apart from the reader's own
        ''' error bytes, which arrive as CByte values from 0 to 255 and are stored in the same
        ''' mError field; ErrorMsg decodes both ranges in one Select.
        ''' </summary>
        Private Const COMMSUCCESS As Integer = 0
        Private Const COMMPORTERROR As Integer = -1
        Private Const COMMBUFFEREMPTY As Integer = -2
        Private Const COMMFAILEDCRC As Integer = -3
        Private Const COMMINVBUFSIZE As Integer = -4
        Private Const COMMANDNOTSUPPORTED As Integer = -5
        Private Const COMMINVPAR As Integer = -7
        Private Const COMMREADERERROR As Integer = -8

#End Region

        ''' <summary>
        ''' Filled by UpdateReaderInfo. S00xType comes from byte 3 of the SA11 reply, and Version
        ''' and ReaderType come from the SA96 reply. Until that succeeds, ReaderType is Nothing, and
        ''' VB string equality then treats it as empty, so no S003 comparison in CheckReader
        ''' matches.
        ''' </summary>
        Private Structure ReaderID
            Public S00xType As S00xReader
            Public ReaderType As String
            Public Version As String
        End Structure

#Region "Private Members"

        ''' <summary>
        ''' The transport for every frame. Connect opens it, Disconnect closes it, and TxCmdRxRsp
        ''' throws before sending anything unless it reports connected.
        ''' </summary>
        Private mStxE2 As New StxE2
        ''' <summary>
        ''' Passed unchanged to RxResponse on every exchange. Nothing in this class adjusts it per
        ''' command, so slow tag writes and quick status queries share one wait limit.
        ''' </summary>
        Private CMD_RESPONSE_TIME_OUT As Integer = 1000
        Private CMD_FRAME_TYPE As StxE2Frame.StxE2FrameType = StxE2Frame.StxE2FrameType.NOTADDRESSED

        ''' <summary>
        ''' Set to True only after the transport opened and UpdateReaderInfo succeeded. IsConnected
        ''' needs both this flag and the transport's own flag, so a reader that opens the link but
        ''' fails the identity queries reports as not connected.
        ''' </summary>
        Private mConnectionStatus As Boolean = False

        ''' <summary>
        ''' Read by CheckReader, FirmWareVersion and ReaderIdentification. It keeps its previous
        ''' contents when the first identity query fails.
        ''' </summary>
        Private mReaderInfo As ReaderID

        ''' <summary>
        ''' Sent as Password0 by C240ClearAccessRights to log in before the protection page is
        ''' rewritten.
        ''' </summary>
        Private Password1 As UInt64 = &HAAAAAAAAAAAAAAAAUL
        ''' <summary>
        ''' The value C240ClearAccessRights writes to block 0 page 1 once the login succeeds.
        ''' C240ReadProtection reads back that same page.
        ''' </summary>
        Private Password2 As UInt64 = &H0UL

        Private mBaudRate As Integer = DEFAULT_BAUD_RATE
        ''' <summary>
        ''' Holds the status of the latest operation. It is 0 after a matched reply, a negative
        ''' local code, an error byte from the reader, an ISO status byte, or 250 or 251 from
        ''' C240ClearAccessRights. Each exchange overwrites it rather than accumulating, so read it
        ''' straight after the call you care about.
        ''' </summary>
        Private mError As Integer

#End Region

        ''' <summary>
        ''' Reuses a stream the caller supplies. Once the link reports connected, the reader
        ''' identity is queried at once, because CheckReader and IsConnected depend on it. If that
        ''' query fails the link stays open, but IsConnected returns False.
        ''' </summary>
        Public Sub Connect(ByVal ByteStreamObject As ByteStreamIO)
            mStxE2.Connect(ByteStreamObject)
            If mStxE2.IsConnected Then
                mConnectionStatus = UpdateReaderInfo()
            Else
                mConnectionStatus = False
            End If
        End Sub

        ''' <summary>
        ''' Same sequence as the stream overload, but it opens the named serial port at the given
        ''' rate with no parity, 8 data bits and one stop bit.
        ''' </summary>
        Public Sub Connect(ByVal ComPort As String, Optional ByVal BaudRate As Integer = DEFAULT_BAUD_RATE)
            mStxE2.ConnectSerial(ComPort, BaudRate, Parity.None, 8, StopBits.One)
            If mStxE2.IsConnected Then
                mConnectionStatus = UpdateReaderInfo()
            Else
                mConnectionStatus = False
            End If
        End Sub

        Public Sub Disconnect()
            ' RF is switched off only while IsConnected holds, because TurnRFOff needs a live
            ' transport. Any exception from it is swallowed so that the transport close below
            ' still runs.
            Try
                If IsConnected Then
                    TurnRFOff()
                End If
            Catch ex As Exception
            End Try

            ' Errors while closing are discarded as well, and both steps sit inside Try blocks
            ' that catch every Exception, so Disconnect itself does not throw.
            Try
                mStxE2.Disconnect()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Two-step identity query used by Connect. SA11 supplies the reader family, then SA96
        ''' supplies the version and model string. It returns True only if both replies carry
        ''' exactly one data block of the required length. It runs before mConnectionStatus is set,
        ''' which works because TxCmdRxRsp checks only the transport flag.
        ''' </summary>
        Public Function UpdateReaderInfo() As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA11)
            Dim rsp As S002Response = Nothing

            If TxCmdRxRsp(cmd, rsp) Then
                ' The family byte sits at index 3, so at least four bytes are needed. A shorter
                ' reply, or one with several blocks, returns False and leaves the previous
                ' mReaderInfo untouched.
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length > 3 Then
                    ' mReaderInfo is replaced here, before SA96 is sent. If the second step then
                    ' fails, the record holds only S00xType, while Version and ReaderType are
                    ' Nothing.
                    mReaderInfo = New ReaderID
                    With mReaderInfo
                        .S00xType = CType(rsp.Data(0)(3), S00xReader)
                    End With

                    'Find Out Detailed Reader Type
                    cmd = New S002Command(CommandId.SA96)
                    If TxCmdRxRsp(cmd, rsp) Then
                        ' At least nine bytes are required: two version bytes plus the model text.
                        ' The rsp variable from SA11 is overwritten by this second exchange.
                        If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length >= 9 Then
                            With mReaderInfo
                                ' Bytes 0 and 1 become a dotted decimal version, and the rest is
                                ' read as ASCII. A reply of 2, 5 followed by the characters
                                ' LF11663 gives Version 2.5 and ReaderType LF11663, which
                                ' CheckReader then compares exactly.
                                .Version = String.Format("{0}.{1}", rsp.Data(0)(0), rsp.Data(0)(1))
                                .ReaderType = Encoding.ASCII.GetString(rsp.Data(0), 2, rsp.Data(0).Length - 2)
                            End With
                            Success = True
                        End If
                    End If
                End If
            End If

            Return Success
        End Function

        'A7 - Reset The S00x Reader
        Public Function ResetReader() As Boolean
            ' Takes no payload. The result only says whether a matching, non-error reply arrived
            ' within the response wait.
            Dim cmd As New S002Command(CommandId.SA15)
            Dim rsp As S002Response = Nothing

            Return TxCmdRxRsp(cmd, rsp)
        End Function

        'A12 - Turn The RF On
        ''' <summary>
        ''' Turns the RF On
        ''' </summary>
        ''' <param name="LowPowerMode">True For LOW Power, False for High Power</param>
        ''' <returns></returns>
        Public Function TurnRFOn(ByVal LowPowerMode As Boolean) As Boolean
            Dim cmd As New S002Command(CommandId.SA12)
            Dim rsp As S002Response = Nothing
            ' High power sends the command with no data. Low power adds the single mode byte
            ' below, so only the presence of that byte distinguishes the two modes on the wire.
            If LowPowerMode Then
                Dim bw As New ByteWriter(False)
                bw.Write(CByte(&H13))
                cmd.SetData(bw.Data)
            End If

            Return TxCmdRxRsp(cmd, rsp)
        End Function

        'A13
        Public Function TurnRFOff() As Boolean
            ' Takes no payload. Disconnect calls it while the connection is still up and ignores
            ' both its result and its exceptions.
            Dim cmd As New S002Command(CommandId.SA13)
            Dim rsp As S002Response = Nothing

            Return TxCmdRxRsp(cmd, rsp)
        End Function

        'A27 - Detects And Returns A Single Tag In The RF Field
        Public Function ScanRF(ByVal ScanChips As TagType, ByVal ReturnID As Boolean, ByVal ChangeReaderSetting As Boolean, ByRef RFTagType As TagType) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA39)
            Dim rsp As S002Response = Nothing

            RFTagType = TagType.NoTag

            Return Success
        End Function

        'A34 - Set The Active Chip Type For All Tag Operations
        Public Function SetTagType(ByVal RFTagType As TagType) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA0)
            Dim rsp As S002Response = Nothing
            ' TT is cleared before the exchange. A failed exchange therefore cannot leave a tag
            ' type from an earlier call for CheckTagPresent to return.
            TT = TagType.NoTag

            Dim bw As New ByteWriter(False)
            bw.Write(CByte(RFTagType))
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If Not (rsp.IsError) Then
                    ' A reply with one empty block still counts as success and leaves TT at NoTag.
                    ' Otherwise byte 0 of the block is taken as the tag type the reader found.
                    If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 Then
                        If rsp.Data(0).Length = 0 Then
                            Success = True
                        ElseIf rsp.Data(0).Length > 0 Then
                            TT = CType(rsp.Data(0)(0), TagType)
                            Success = True
                        End If
                    End If
                Else
                    mError = CByte(rsp.ErrId)
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' Hand-off from SetTagType to CheckTagPresent. Only those two members read or write it, so
        ''' it must be written by SetTagType before CheckTagPresent reads it, which CheckTagPresent
        ''' ensures by calling SetTagType itself.
        ''' </summary>
        Private TT As TagType

        ''' <summary>
        ''' Asks the reader to select a chip type automatically and reports what it found. It
        ''' returns NoTag both when the exchange fails and when the reply carries no type byte.
        ''' </summary>
        Public Function CheckTagPresent() As TagType
            If SetTagType(TagType.CAuto) Then
                Return TT
            End If
            Return TagType.NoTag
        End Function

#Region "Standalone Mode Functions"

        'A42
        Public Function GetIO(ByRef IOStatus As S00xIO) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA7)
            Dim rsp As S002Response = Nothing
            ' IOStatus is cleared first, so it is Nothing after any failure. Success needs a
            ' single reply block of exactly four bytes, which is handed to S00xIO.TryParse.
            IOStatus = Nothing

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 4 Then
                    IOStatus = S00xIO.TryParse(rsp.Data(0))
                    Success = True
                End If
            End If

            Return Success
        End Function

        'A42
        Public Function SetIO(ByVal IOsetting As S00xIO) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA7)
            Dim rsp As S002Response = Nothing
            ' A Nothing setting returns False without contacting the reader. Otherwise the same
            ' command id as GetIO is sent, this time with a two-byte payload: a flag byte and a
            ' pin bitmask.
            If IOsetting Is Nothing Then Return False
            Dim bw As New ByteWriter(False)

            'Write IO Buffer First Item
            If IOsetting.SignalDetectionPin Then
                ' The signal detection pin is encoded as the value 2 in the first byte when
                ' enabled, and as 0 otherwise.
                bw.Write(CByte(2))
            Else
                bw.Write(CByte(0))
            End If

            ' Bits 0 to 3 carry VIO1 to VIO4, and bits 4 to 7 carry DIO1 to DIO4. For example,
            ' VIO1 with DIO2 gives 1 + 32 = 33 (0x21). All eight set gives 255, which still fits
            ' CByte.
            Dim DataValue As Integer = 0

            If (IOsetting.VIO1) Then DataValue += 1
            If (IOsetting.VIO2) Then DataValue += 2
            If (IOsetting.VIO3) Then DataValue += 4
            If (IOsetting.VIO4) Then DataValue += 8
            If (IOsetting.DIO1) Then DataValue += 16
            If (IOsetting.DIO2) Then DataValue += 32
            If (IOsetting.DIO3) Then DataValue += &H40
            If (IOsetting.DIO4) Then DataValue += &H80

            bw.Write(CByte(DataValue))
            cmd.SetData(bw.Data)

            Return TxCmdRxRsp(cmd, rsp)
        End Function

        'A48
        Public Function SetStandaloneMode(ByVal Paramater As StandaloneModeParameter, ByVal Setting As Byte()) As Boolean
            ' The payload is the parameter byte followed by the raw setting bytes, which are
            ' passed through without checking. GetStandaloneModeSetting sends the same command id
            ' with only the parameter byte.
            Dim cmd As New S002Command(CommandId.SA14)
            Dim rsp As S002Response = Nothing

            Dim bw As New ByteWriter
            bw.Write(CByte(Paramater))
            bw.Write(Setting)
            cmd.SetData(bw.Data)

            Return TxCmdRxRsp(cmd, rsp)
        End Function

        'A51
        Public Function GetStandaloneModeSetting(ByVal Paramater As StandaloneModeParameter, ByRef Setting As Byte()) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA14)
            Dim rsp As S002Response = Nothing

            Dim bw As New ByteWriter
            bw.Write(CByte(Paramater))
            cmd.SetData(bw.Data)

            ' The single reply block goes through ArrayEx.Clone into Setting. On failure, Setting
            ' keeps the value the caller passed in.
            If TxCmdRxRsp(cmd, rsp) AndAlso rsp.Data.Count = 1 Then
                Setting = ArrayEx.Clone(rsp.Data(0))
                Success = True
            End If

            Return Success
        End Function

#End Region

#Region "Tag-IT/i-code 2 Functions"

        '1      - C210 - READ ID
        Public Function C210ReadTagId(ByRef TagId As UInt64) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA1)
            Dim rsp As S002Response = Nothing

            ' CheckReader refuses this call on the S003 printer model. It then records
            ' COMMANDNOTSUPPORTED and returns without touching the link.
            If Not (CheckReader(TagType.C210)) Then
                mError = S002Comm.COMMANDNOTSUPPORTED
                Return False
            End If
            TagId = 0
            Dim bw As New ByteWriter(False)

            ' The request is one zero byte, and the reply must be exactly eight bytes.
            bw.Write(CByte(0))
            cmd.SetData(bw.Data)
            If TxCmdRxRsp(cmd, rsp) Then

                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 8 Then
                    ' BitConverter decodes the eight bytes in the machine's byte order, which is
                    ' little-endian on common platforms. C240ReadTagId instead uses ByteReader for
                    ' the same size of value.
                    TagId = BitConverter.ToUInt64(rsp.Data(0), 0)
                    Success = True
                End If
            End If

            Return Success
        End Function

        '1      - C240 - READ ID
        Public Function C240ReadTagId(ByRef TagId As UInt64) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA1)
            Dim rsp As S002Response = Nothing

            ' Reads page 0 of block 0 as one 8-byte page. Unlike C210ReadTagId, TagId is not reset
            ' here, so on failure it keeps whatever value the caller passed.
            If Not CheckReader(TagType.C240) Then
                mError = COMMANDNOTSUPPORTED
                Return Success
            End If

            Dim bw As New ByteWriter(False)
            bw.Write(CByte(0)) 'Block Number And Page
            bw.Write(CByte(1)) 'Number Of Pages To Read
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 8 Then
                    Dim br As New ByteReader(rsp.Data(0))
                    TagId = br.ReadUInt64
                    Success = True
                End If
            End If

            Return Success
        End Function

        'A1    - C240 - READ BLOCK
        ''' <summary>
        '''   Read Data From (Block 1,7) (Page 0-3)
        '''   Read Data From (Block 0) (Page 0 and 1)
        ''' </summary>
        ''' <param name="Block"></param>
        ''' <param name="BlockData"></param>
        ''' <returns></returns>
        Public Function C240ReadBlock(ByVal Block As Byte, ByRef BlockData As UInt64()) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA1)
            Dim rsp As S002Response = Nothing

            If Not CheckReader(TagType.C240) Then
                mError = COMMANDNOTSUPPORTED
                Return False
            End If

            ' Only blocks 1 to 7 can be read whole here. Block 0 pages go through
            ' C240ReadBlockPage, which applies the narrower page rules for that block.
            If (Block < 1 OrElse Block > 7) Then Throw New ArgumentException("Invalid Block", "Block")

            BlockData = Nothing

            'EXAMPLE
            'Read Address & Data (5, 0011 11 00b)
            '***********************************************************************************
            'Command Frame				    C1h FRAMEID 	LEN (2) 	5Ch 	BL_A (0011 0000b) 	
            'Buffer Length (00 00 11 11b) 
            '***********************************************************************************
            'Response Frame				    C1h	FRAMEID *	STATUS	 AD0	 AD1	 AD2	 AD3	
            'AD4	 AD5	 AD6	 AD7	 AD8	 AD9	 AD10	AD11	AD12	AD13	AD14	AD15	 CRCL	 CRCH
            '***********************************************************************************

            Dim bw As New ByteWriter(False)
            ' The address byte puts the block in the high nibble and the starting page in the low
            ' nibble, so block 5 gives 0x50. The count of 4 then asks for pages 0 to 3.
            bw.Write(CByte((Block << 4) + 0)) 'Block Number And Page 0
            bw.Write(CByte(4)) '<-Read 4 Pages
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                ' Four 8-byte pages make the required 32 bytes. They are returned as four UInt64
                ' values in page order; any other length leaves BlockData Nothing.
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 32 Then
                    Dim br As New ByteReader(rsp.Data(0))
                    BlockData = br.ReadUInt64Array(4)
                    Success = True
                End If
            End If
            Return Success
        End Function

        'A1
        Public Function C240ReadBlockPage(ByVal Block As Byte, ByVal Page As Byte, ByRef BlockData As UInt64) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA1)
            Dim rsp As S002Response = Nothing

            If Not CheckReader(TagType.C240) Then
                mError = COMMANDNOTSUPPORTED
                Return False
            End If

            If Block < 0 Or Block > 7 Then Throw New ArgumentException("Invalid Block", "Block")
            ' Block 0 exposes only pages 0 and 1, so pages 2 and 3 are refused for it. The check
            ' after this one limits every block to pages 0 to 3.
            If Block = 0 AndAlso (Page = 2 Or Page = 3) Then Throw New ArgumentException("Invalid Page for Block 0")
            If Page < 0 Or Page > 3 Then Throw New ArgumentException("Invalid Page", "Page")

            BlockData = 0
            Dim bw As New ByteWriter(False)
            ' Uses the same block and page packing as C240ReadBlock: block 3 page 2 gives 0x32. A
            ' count of 1 means the reply must be a single 8-byte page.
            bw.Write(CByte(Block << 4) + Page)
            bw.Write(CByte(1)) '<-One Page
            cmd.SetData(bw.Data)
            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 8 Then
                    Dim br As New ByteReader(rsp.Data(0))
                    BlockData = br.ReadUInt64
                    Success = True
                End If
            End If
            Return Success
        End Function

        'A3    - C240 - WRITE BLOCK
        Public Function C240WriteBlockPage(ByVal Block As Byte, ByVal Page As Byte, ByVal BlockData As UInt64) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA3)
            Dim rsp As S002Response = Nothing

            If Not CheckReader(TagType.C240) Then
                mError = COMMANDNOTSUPPORTED
                Return False
            End If

            If Block < 0 Or Block > 7 Then Throw New ArgumentException("Invalid Block", "Block")
            ' Block 0 can only be written at page 1, the page used by C240ReadProtection and
            ' C240WriteProtection.
            If Block = 0 AndAlso (Page <> 1) Then Throw New ArgumentException("Invalid Page for Block 0")
            If Page < 0 Or Page > 3 Then Throw New ArgumentException("Invalid Page", "Page")

            Dim bw As New ByteWriter(False)
            ' Adding 0x08 to the packed address marks this as a page write. For example, block 2
            ' page 3 gives 0x20 + 0x08 + 3 = 0x2B, followed by the eight data bytes.
            bw.Write(CByte((Block << 4) + &H8 + Page)) 'Write Page Only
            bw.Write(BlockData)
            cmd.SetData(bw.Data)
            ' The result is only whether TxCmdRxRsp matched a non-error reply; no reply data is
            ' inspected.
            Return TxCmdRxRsp(cmd, rsp)
        End Function

        'A2    - C240 - CHECK PASSWORD
        Public Function C240CheckPassword(ByVal PasswordToCheck As C240Password, ByVal Password As UInt64) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA2)
            Dim rsp As S002Response = Nothing

            If Not CheckReader(TagType.C240) Then
                mError = COMMANDNOTSUPPORTED
                Return False
            End If

            ' Only the two defined password selectors are accepted. The selector byte sent is the
            ' enum value plus 0x08, followed by the 8-byte password.
            If PasswordToCheck <> C240Password.Password0 AndAlso PasswordToCheck <> C240Password.Password1 Then Throw New ArgumentException("Invalid C240 Password", "PasswordToCheck")

            Dim bw As New ByteWriter(False)

            bw.Write(CByte(PasswordToCheck + &H8))

            'PASSWORDS TO WRITE
            bw.Write(Password)
            cmd.SetData(bw.Data)
            If TxCmdRxRsp(cmd, rsp) Then
                If Not rsp.IsError Then
                    Success = True
                End If
            End If

            Return Success
        End Function

        'Login Then:
        'mp3    - C240 - WRITE PROTECTION (Clear Access Rights Page)
        Public Function C240ClearAccessRights() As Boolean
            Dim Success As Boolean = False
            ' The login must succeed first, because the protection page is written only inside
            ' this branch. On failure, the reader's own error code is replaced by 250 for the
            ' login or 251 for the write, which ErrorMsg reports as Login Failed and Clear Access
            ' Rights Failed.
            Success = C240CheckPassword(C240Password.Password0, Password1)
            If Success Then
                Success = C240WriteBlockPage(0, 1, Password2)
                If Not Success Then _
                mError = 251
            Else
                mError = 250
            End If

            Return Success
        End Function

        'A36
        Public Function C240ReadProtection(ByRef Protection As UInt64) As Boolean
            ' Block 0 page 1 holds the protection value. This method and C240WriteProtection only
            ' fix the address; the page helpers still apply CheckReader and their own argument
            ' checks.
            Return C240ReadBlockPage(0, 1, Protection)
        End Function

        'A37
        Public Function C240WriteProtection(ByVal Protection As UInt64) As Boolean
            Return C240WriteBlockPage(0, 1, Protection)
        End Function

        'A42For Auto-Locking When Using the write Directive
        'Disabled (C240 w/Read Optimization Not Enabled)
        Public Function ISOGetAlikeWritingRequestTimings(ByRef OptionFlagRequestTiming As Byte, ByRef RepetitionShiftTiming As Byte) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA42)
            Dim rsp As S002Response = Nothing

            ' Success needs one reply block of exactly two bytes, read in order as the option-flag
            ' request timing and the repetition shift timing. If either check fails, the ByRef
            ' outputs are left as they were.
            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.IsError Then
                    mError = CByte(rsp.ErrId)
                ElseIf rsp.Data.Count = 1 AndAlso _
                    rsp.Data(0).Length = 2 Then
                    'OPTION_REQUEST_FLAG_TIMING (1 byte) from 0x00 to 0x3F
                    'REPETITION_SHIFT_TIMING (1 byte) from 0x00 to 0xFF REPETITION_SHIFT_TIMING
                    OptionFlagRequestTiming = rsp.Data(0)(0)
                    RepetitionShiftTiming = rsp.Data(0)(1)
                    Success = True
                End If
            End If
            Return Success
        End Function

        'A43 For Auto-Locking When Using the write Directive
        'Disabled (C240 w/Read Optimization Not Enabled)
        Public Function ISOSetAlikeWritingRequestTimings(ByVal OptionFlagRequestTiming As Byte, ByVal RepetitionShiftTiming As Byte) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA42)
            Dim rsp As S002Response = Nothing
            ' Only the first value is range-checked. Anything above 0x3F throws before any
            ' exchange, matching the range noted on the getter.
            If OptionFlagRequestTiming > &H3F Then Throw New ArgumentOutOfRangeException("OptionFlagRequestTiming", OptionFlagRequestTiming, "Can Not Exceed 0x3F")

            Dim bw As New ByteWriter(False)
            bw.Write(OptionFlagRequestTiming)
            bw.Write(RepetitionShiftTiming)
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.IsError Then
                    mError = CByte(rsp.ErrId)
                Else
                    Success = True
                End If
            End If
            Return Success
        End Function

        'A40 - Execute ISO Command. Respond To All Tags In Field. See PDF: A40 ISO Command
        Public Function ISOCmdExec(ByVal RequestType As S002.S002ISO15693RequestType, ByVal ISOCmd As RFID.ISO15693.ISO15693Command, ByRef Response As RFID.ISO15693.ISO15693Response) As Boolean
            ' Wraps one ISO 15693 request in an SA40 reader command. The request type, ISO flags
            ' and ISO command id go as single bytes, followed by the ISO data unchanged. Every ISO
            ' helper except ISOInventory goes through here, so their failures end up in mError as
            ' either a transport code or an ISO status byte.
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA40)
            Dim rsp As S002Response = Nothing

            Dim bw As New ByteWriter(False)
            bw.Write(CByte(RequestType))
            bw.Write(CByte(ISOCmd.Flags))
            bw.Write(CByte(ISOCmd.CmdId))
            bw.Write(ISOCmd.Data)
            cmd.SetData(bw.Data)

            ' When TxCmdRxRsp fails, Response is not assigned, and mError already holds the
            ' transport status.
            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 Then
                    ' Byte 0 of the reply block is the reader's ISO status. Zero means the tag
                    ' answered, and the rest of the block is parsed as the tag response. A
                    ' non-zero value goes to mError, where LastISOCMDStatusMessage decodes it, for
                    ' example 1 as No Tag and 2 as Chip Collision.
                    If rsp.Data(0)(0) = 0 Then
                        'C1h	FRAMEID*	STATUS	TAGINFO 1		TAGINFO N		ISORESPONSE 
                        Response = ISO15693Response.TryParse(rsp.Data(0), 1, rsp.Data(0).Length - 1)
                        Success = True
                    Else
                        mError = rsp.Data(0)(0)
                    End If
                Else
                    ' A reply that is Nothing or has more than one block is reported as a general
                    ' reader error, COMMREADERERROR (-8).
                    mError = COMMREADERERROR
                End If
            End If
            Return Success
        End Function

        'A40
        Public Function ISOInventory(ByRef TagList As List(Of UInt64)) As Boolean
            Dim Success As Boolean = False
            Dim ObjectList As List(Of TagInfo) = Nothing
            ' Runs the TagInfo inventory and keeps only the UIDs, in reply order. Unlike that
            ' overload, it returns False when no tag was accepted, and in that case TagList keeps
            ' the caller's value.
            If ISOInventory(ObjectList) Then
                If ObjectList IsNot Nothing AndAlso ObjectList.Count > 0 Then
                    TagList = New List(Of UInt64)

                    For Each TI As TagInfo In ObjectList
                        TagList.Add(TI.UID)
                    Next

                    Success = True
                End If
            End If
            Return Success
        End Function

        'A40
        Public Function ISOInventory(ByRef TagList As List(Of TagInfo)) As Boolean
            Dim Success As Boolean = False
            ' This cannot use ISOCmdExec, because that method demands exactly one reply block,
            ' while an inventory returns one block per tag. So the same SA40 frame is built by
            ' hand below.
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.InventoryFlag, ISO15693.CommandId.Inventory)
            ' TagList is replaced before anything is sent. It is therefore an empty list rather
            ' than Nothing when the exchange fails.
            TagList = New List(Of TagInfo)

            Dim bw As New ByteWriter(True)
            ' The ISO payload is a single zero byte following the flags and command id.
            bw.Write(CByte(0))
            ISOCmd.SetData(bw.Data)

            Dim cmd As New S002Command(CommandId.SA40)

            Dim rsp As S002Response = Nothing

            bw = New ByteWriter(False)
            ' Sent as a basic writing request, using the same byte order as ISOCmdExec: request
            ' type, flags, command id, then data.
            bw.Write(CByte(S002ISO15693RequestType.BasicWritingRequest))
            bw.Write(CByte(ISOCmd.Flags))
            bw.Write(CByte(ISOCmd.CmdId))
            bw.Write(ISOCmd.Data)
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.Data IsNot Nothing AndAlso rsp.Data.Count > 0 Then
                    For Each data As Byte() In rsp.Data
                        ' Blocks whose status byte has a non-zero low nibble are skipped. In an
                        ' accepted block, byte 1 is the information flag, byte 2 the DSFID, and
                        ' bytes 3 to 10 the UID, decoded in machine byte order by BitConverter.
                        If (data(0) And &HF) = 0 Then
                            Dim TI As New TagInfo

                            TI.InformationFlag = CType(data(1), InfoFlag)
                            TI.DSFID = data(2)
                            TI.UID = BitConverter.ToUInt64(data, 3)

                            TagList.Add(TI)
                        End If
                    Next
                    ' Success only needs at least one block. A reply whose blocks all carry error
                    ' status therefore returns True with an empty list.
                    Success = True
                End If
            End If
            Return Success
        End Function

        'A41
        Public Function ISOGetSystemInfo(ByRef ISOTagInfo As TagInfo) As Boolean
            Dim Success As Boolean = False
            ' Sent without the Address flag or a UID. TagInfo.TryParse turns a good ISO reply into
            ' the result, while an ISO error code goes to mError and ISOTagInfo is left as passed.
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.GetSystemInformation)
            Dim ISORsp As ISO15693Response = Nothing

            If (ISOCmdExec(S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp)) Then
                If Not ISORsp.IsError Then
                    ISOTagInfo = TagInfo.TryParse(ISORsp)
                    Success = True
                Else
                    mError = CInt(ISORsp.ErrId)
                End If
            End If

            Return Success
        End Function

        Public Function ISOGetMultipleBlockSecurityStatus(ByVal UID As UInt64, ByVal FirstBlockNumber As Byte, ByVal NumberOfBlocks As Byte, ByRef BlockStatus As Byte()) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.GetMultipleBlockSecurityStatus)
            Dim ISORsp As ISO15693Response = Nothing

            ' A zero count is refused because the count is sent minus one, as ISO 15693 encodes
            ' it. The next check throws when the last block would pass 255. For example, first
            ' block 10 with 4 blocks sends 10 and 3.
            If NumberOfBlocks = 0 Then Throw New ArgumentException("Invalid Number of Blocks", "NumberOfBlocks")
            If CInt(FirstBlockNumber) + NumberOfBlocks > 255 Then Throw New ArgumentException("Invalid Combination of First Block and Number of Blocks", "FirstBlock, NumberOfBlocks")

            BlockStatus = Nothing
            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(FirstBlockNumber)
            bw.Write(CByte(NumberOfBlocks - 1))
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                ElseIf ISORsp.Data.Length = NumberOfBlocks + 6 Then
                    BlockStatus = New Byte(NumberOfBlocks - 1) {}
                    Array.Copy(ISORsp.Data, 6, BlockStatus, 0, NumberOfBlocks)
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' Same checks and reply layout as the addressed overload: six leading bytes plus one
        ''' status byte per block. The UID is left out of the payload and the Address flag is not
        ''' set.
        ''' </summary>
        Public Function ISOGetMultipleBlockSecurityStatus(ByVal FirstBlockNumber As Byte, ByVal NumberOfBlocks As Byte, ByRef BlockStatus As Byte()) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.GetMultipleBlockSecurityStatus)
            Dim ISORsp As ISO15693Response = Nothing

            If NumberOfBlocks = 0 Then Throw New ArgumentException("Invalid Number of Blocks", "NumberOfBlocks")
            If CInt(FirstBlockNumber) + NumberOfBlocks > 255 Then Throw New ArgumentException("Invalid Combination of First Block and Number of Blocks", "FirstBlock, NumberOfBlocks")

            BlockStatus = Nothing
            Dim bw As New ByteWriter(True)
            bw.Write(FirstBlockNumber)
            bw.Write(CByte(NumberOfBlocks - 1))
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                ElseIf ISORsp.Data.Length = NumberOfBlocks + 6 Then
                    BlockStatus = New Byte(NumberOfBlocks - 1) {}
                    Array.Copy(ISORsp.Data, 6, BlockStatus, 0, NumberOfBlocks)
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' Locks use AlikeWritingRequest combined with UseSavedAirProtocol, the same request type
        ''' as every ISO write in this class. Success means only that the tag reported no ISO error;
        ''' nothing is read back.
        ''' </summary>
        Public Function ISOLockBlock(ByVal UID As UInt64, ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.LockBlock)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ' The option flag is ORed in only when asked for, on top of the sub-carrier,
                ' data-rate and address flags set above.
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(BlockNumber)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' The payload is just the block number. The Address flag and UID are left out, which is
        ''' the only difference from the addressed overload.
        ''' </summary>
        Public Function ISOLockBlock(ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.LockBlock)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(BlockNumber)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' BlockSize is the caller's statement of the tag's block size. A reply of any other length
        ''' returns False while mError keeps the 0 from the matched exchange, so LastStatusCode
        ''' alone does not reveal a size mismatch.
        ''' </summary>
        Public Function ISOReadSingleBlock(ByVal UID As UInt64, ByVal BlockNumber As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.ReadSingleBlock)
            Dim ISORsp As ISO15693Response = Nothing

            BlockData = Nothing
            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(BlockNumber)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                ElseIf ISORsp.Data IsNot Nothing AndAlso ISORsp.Data.Length = BlockSize Then
                    BlockData = New Byte(BlockSize - 1) {}
                    Array.Copy(ISORsp.Data, 0, BlockData, 0, BlockSize)
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' Same length check against BlockSize as the addressed overload; only the UID and the
        ''' Address flag are dropped.
        ''' </summary>
        Public Function ISOReadSingleBlock(ByVal BlockNumber As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.ReadSingleBlock)
            Dim ISORsp As ISO15693Response = Nothing

            BlockData = Nothing
            Dim bw As New ByteWriter(True)
            bw.Write(BlockNumber)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                ElseIf ISORsp.Data IsNot Nothing AndAlso ISORsp.Data.Length = BlockSize Then
                    BlockData = New Byte(BlockSize - 1) {}
                    Array.Copy(ISORsp.Data, 0, BlockData, 0, BlockSize)
                    Success = True
                End If
            End If

            Return Success
        End Function

        Public Function ISOReadMultipleBlocks(ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
            ' Unaddressed form: the zero UID is ignored because WithUID is False.
            Return ISOReadMultipleBlocks(0UL, FirstBlock, NumBlocks, BlockData, BlockSize, False)
        End Function

        Public Function ISOReadMultipleBlocks(ByVal UID As UInt64, ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
            ' Addressed form: the UID goes into the payload and the Address flag is set.
            Return ISOReadMultipleBlocks(UID, FirstBlock, NumBlocks, BlockData, BlockSize, True)
        End Function

        Private Function ISOReadMultipleBlocks(ByVal UID As UInt64, ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte, ByVal WithUID As Boolean) As Boolean
            Dim Success As Boolean = False
            ' MaxBlocks caps one request by block size: 32 \ 4 - 1 = 7 blocks of 4 bytes, or 32 \
            ' 8 - 1 = 3 blocks of 8 bytes. For block sizes above 16 the cap drops to 0 or below,
            ' so any non-zero NumBlocks throws. A BlockSize of 0 divides by zero.
            Dim MaxBlocks As Integer = 32 \ BlockSize - 1
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.ReadMultipleBlocks)
            Dim ISORsp As ISO15693Response = Nothing

            If NumBlocks > MaxBlocks Then Throw New ArgumentOutOfRangeException("NumBlocks", NumBlocks, "Can Not Exceed: " & MaxBlocks & " For this BlockSize")

            BlockData = Nothing
            Dim bw As New ByteWriter(True)
            If WithUID Then
                bw.Write(UID)
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.Address
            End If
            bw.Write(FirstBlock)
            ' The count is encoded minus one. A NumBlocks of 0 makes CByte(-1), which raises
            ' OverflowException.
            bw.Write(CByte(NumBlocks - 1))
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                ElseIf ISORsp.Data IsNot Nothing AndAlso ISORsp.Data.Length = NumBlocks * BlockSize Then
                    BlockData = New Byte(NumBlocks * BlockSize - 1) {}
                    Array.Copy(ISORsp.Data, 0, BlockData, 0, NumBlocks * BlockSize)
                    Success = True
                End If
            End If

            Return Success
        End Function

        Public Function ISOWriteSingleBlock(ByVal UID As UInt64, ByVal BlockNumber As Byte, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.WriteSingleBlock)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            ' ReDim Preserve acts on this method's own copy of the array reference, so the
            ' caller's array keeps its size. Shorter input is padded with zero bytes, and longer
            ' input is cut to BlockSize.
            ReDim Preserve BlockData(BlockSize - 1)

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(BlockNumber)
            bw.Write(BlockData)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        Public Function ISOWriteSingleBlock(ByVal BlockNumber As Byte, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.WriteSingleBlock)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            ' Same resizing as the addressed overload: the block sent is always exactly BlockSize
            ' bytes, padded with zeros or truncated.
            ReDim Preserve BlockData(BlockSize - 1)

            Dim bw As New ByteWriter(True)
            bw.Write(BlockNumber)
            bw.Write(BlockData)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        Private Function ISOWriteMultipleBlocks(ByVal UID As UInt64, ByVal FirstBlockNumber As Byte, ByVal NumberofBlocks As Byte, ByVal BlockData As Byte(), ByVal WriteOptionFlag As Boolean, ByVal BlockSize As Byte) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.WriteMultipleBlocks)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            ReDim Preserve BlockData(CInt(NumberofBlocks) * BlockSize - 1)

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(FirstBlockNumber)
            bw.Write(CByte(NumberofBlocks - 1))
            bw.Write(BlockData)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        Public Function ISOReadTagBuffer(ByVal UID As UInt64, ByVal StartBlock As Byte, ByVal BlocksToRead As Byte, ByRef BlockData As Byte(), Optional ByVal BlockSize As Byte = 4) As Boolean
            BlockData = Nothing
            Dim LastBlock As Integer
            Dim MaxBlocks As Integer = 32 \ BlockSize - 1
            ' The result buffer holds BlocksToRead * BlockSize bytes. With BlocksToRead 0 it is
            ' empty, LastBlock falls below StartBlock, the loop does not run, and the method
            ' returns True with an empty array.
            Dim Buffer As Byte() = New Byte(BlocksToRead * BlockSize - 1) {}
            LastBlock = StartBlock + BlocksToRead - 1

            ' The read is split into ISOReadMultipleBlocks requests of at most MaxBlocks blocks.
            ' For StartBlock 0 with 20 blocks of 4 bytes, MaxBlocks is 7 and the loop runs at 0, 7
            ' and 14. The last chunk is cut to 19 - 14 + 1 = 6 blocks.
            For BlockNumber As Integer = StartBlock To LastBlock Step MaxBlocks
                Dim Count As Integer = MaxBlocks
                If BlockNumber + MaxBlocks - 1 > LastBlock Then
                    Count = LastBlock - BlockNumber + 1
                End If

                Dim Data As Byte() = New Byte(Count * BlockSize - 1) {}
                ' The first failing chunk ends the read. BlockData stays Nothing, so no partly
                ' filled buffer ever reaches the caller, and mError holds the failing chunk's
                ' status.
                If Not ISOReadMultipleBlocks(UID, CByte(BlockNumber), CByte(Count), Data, BlockSize) Then
                    Return False
                End If

                ' The offset comes from the block's distance from StartBlock. In the 20-block
                ' example, the chunks land at byte offsets 0, 28 and 56 of the 80-byte buffer.
                Dim Offset As Integer = (BlockNumber - StartBlock) * BlockSize
                Array.Copy(Data, 0, Buffer, Offset, Data.Length)
            Next

            BlockData = Buffer
            Return True
        End Function

        Public Function ISOReadTagBuffer(ByVal StartBlock As Byte, ByVal BlocksToRead As Byte, ByRef BlockData As Byte(), Optional ByVal BlockSize As Byte = 4) As Boolean
            BlockData = Nothing
            Dim LastBlock As Integer
            Dim MaxBlocks As Integer = 32 \ BlockSize - 1
            Dim Buffer As Byte() = New Byte(BlocksToRead * BlockSize - 1) {}
            LastBlock = StartBlock + BlocksToRead - 1

            ' Same chunking and offsets as the addressed overload, going through the unaddressed
            ' ISOReadMultipleBlocks.
            For BlockNumber As Integer = StartBlock To LastBlock Step MaxBlocks
                Dim Count As Integer = MaxBlocks
                If BlockNumber + MaxBlocks - 1 > LastBlock Then
                    Count = LastBlock - BlockNumber + 1
                End If

                Dim Data As Byte() = New Byte(Count * BlockSize - 1) {}
                If Not ISOReadMultipleBlocks(CByte(BlockNumber), CByte(Count), Data, BlockSize) Then
                    Return False
                End If

                Dim Offset As Integer = (BlockNumber - StartBlock) * BlockSize
                Array.Copy(Data, 0, Buffer, Offset, Data.Length)
            Next

            BlockData = Buffer
            Return True
        End Function

        Public Function ISOWriteTagBuffer(ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Offset As Integer = 0
            Dim BlockBuffer As Byte() = New Byte(BlockSize - 1) {}
            ' Writes go block by block through ISOWriteSingleBlock rather than as multi-block
            ' requests. BlockData is first sized to BlocksToWrite * BlockSize on a local
            ' reference, so short input is padded with zeros and the caller's array is not
            ' resized.
            ReDim Preserve BlockData(BlocksToWrite * BlockSize - 1)

            ' The loop bound runs one past the last block, but the Offset test below stops it
            ' after exactly BlocksToWrite writes. For example, start 5 with 3 blocks of 4 bytes
            ' writes blocks 5, 6 and 7, then exits when Offset reaches 12.
            For BlockNumber As Integer = StartBlock To StartBlock + BlocksToWrite
                Array.Copy(BlockData, Offset, BlockBuffer, 0, BlockSize)
                Offset += BlockSize
                ' A failure returns False at once. Blocks written before it stay written on the
                ' tag, and mError holds that block's status.
                If Not ISOWriteSingleBlock(CByte(BlockNumber), BlockBuffer, BlockSize, WriteOptionFlag) Then
                    Return False
                End If
                If Offset >= BlocksToWrite * BlockSize Then
                    Exit For
                End If
            Next

            Return True
        End Function

        Public Function ISOWriteTagBuffer(ByVal UID As UInt64, ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Offset As Integer = 0
            Dim BlockBuffer As Byte() = New Byte(BlockSize - 1) {}
            ReDim Preserve BlockData(BlocksToWrite * BlockSize - 1)

            ' Same block-by-block loop and stopping rule as the unaddressed overload, but each
            ' write carries the UID and the Address flag.
            For BlockNumber As Integer = StartBlock To StartBlock + BlocksToWrite
                Array.Copy(BlockData, Offset, BlockBuffer, 0, BlockSize)
                Offset += BlockSize
                If Not ISOWriteSingleBlock(UID, CByte(BlockNumber), BlockBuffer, BlockSize, WriteOptionFlag) Then
                    Return False
                End If
                If Offset >= BlocksToWrite * BlockSize Then
                    Exit For
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' The payload is the UID followed by the DSFID byte, sent with the usual write request
        ''' type. The option flag is added only on request.
        ''' </summary>
        Public Function ISOWriteDSFID(ByVal UID As UInt64, ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.WriteDSFID)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(DSFID)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' The payload is only the DSFID byte; the UID and Address flag are omitted.
        ''' </summary>
        Public Function ISOWriteDSFID(ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.WriteDSFID)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(DSFID)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' The payload is the UID alone, since locking the DSFID takes no value.
        ''' </summary>
        Public Function ISOLockDSFID(ByVal UID As UInt64, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.LockDSFID)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' No SetData call is made, so the request carries whatever data the ISO15693Command starts
        ''' with, and no UID.
        ''' </summary>
        Public Function ISOLockDSFID(ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.LockDSFID)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' The payload is the UID followed by the AFI byte, with the same request type and
        ''' option-flag handling as the other ISO writes.
        ''' </summary>
        Public Function ISOWriteAFI(ByVal UID As UInt64, ByVal AFI As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.WriteAFI)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            bw.Write(AFI)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' The payload is only the AFI byte; the UID and Address flag are omitted.
        ''' </summary>
        Public Function ISOWriteAFI(ByVal AFI As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.WriteAFI)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(AFI)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' The payload is the UID alone, since locking the AFI takes no value.
        ''' </summary>
        Public Function ISOLockAFI(ByVal UID As UInt64, ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate Or RequestFlags.Address, ISO15693.CommandId.LockAFI)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            Dim bw As New ByteWriter(True)
            bw.Write(UID)
            ISOCmd.SetData(bw.Data)

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

        ''' <summary>
        ''' No SetData call is made and no UID is sent; only the flags and command id define the
        ''' request.
        ''' </summary>
        Public Function ISOLockAFI(ByVal WriteOptionFlag As Boolean) As Boolean
            Dim Success As Boolean = False
            Dim ISOCmd As New ISO15693Command(RequestFlags.SubCarrier Or RequestFlags.HighDataRate, ISO15693.CommandId.LockAFI)
            Dim ISORsp As ISO15693Response = Nothing

            If WriteOptionFlag Then
                ISOCmd.Flags = ISOCmd.Flags Or RequestFlags.OptionFlag
            End If

            If ISOCmdExec(S002ISO15693RequestType.AlikeWritingRequest Or S002ISO15693RequestType.UseSavedAirProtocol, ISOCmd, ISORsp) Then
                If ISORsp.IsError Then
                    mError = CInt(ISORsp.ErrId)
                Else
                    Success = True
                End If
            End If

            Return Success
        End Function

#Region "C270 - ICode 1 Functions"

        ''' <summary>
        ''' Reads blocks 0 and 1 as two UInt32 values and joins them, with block 1 as the high half.
        ''' Reading any other count, or a failed read, returns False and leaves TagUID as passed.
        ''' </summary>
        Public Function C270ReadTag(ByVal ReadType As C270ReadType, ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByVal TimeSlot As Byte, ByRef TagUID As UInt64) As Boolean
            Dim Success As Boolean = False
            Dim BlockData As UInt32() = Nothing

            If C270ReadBlocks(ReadType, 0, 2, FamilyCode, ApplicationNumber, TimeSlot, BlockData) AndAlso BlockData IsNot Nothing AndAlso BlockData.Length = 2 Then
                ' For example, block 0 = 0x11223344 and block 1 = 0x55667788 give
                ' 0x5566778811223344. CULng widens block 1 before the shift, so its bits are not
                ' lost.
                TagUID = (CULng(BlockData(1)) << 32) + BlockData(0)
                Success = True
            End If

            Return Success
        End Function

        Public Function C270UnselectedReadTag(ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByRef TagUID As UInt64) As Boolean
            ' Unselected read with the caller's family and application; the time slot is not sent
            ' for this read type.
            Return C270ReadTag(C270ReadType.UnselectedRW, FamilyCode, ApplicationNumber, 0, TagUID)
        End Function

        Public Function C270UnselectedReadTag(ByRef TagUID As UInt64) As Boolean
            ' Unselected read with family and application both sent as 0.
            Return C270ReadTag(C270ReadType.UnselectedRW, 0, 0, 0, TagUID)
        End Function

        Public Function C270SelectedReadTag(ByVal TimeSlot As Byte, ByRef TagUID As UInt64) As Boolean
            ' Selected read in the given time slot; family and application are not sent for this
            ' read type.
            Return C270ReadTag(C270ReadType.SelectedRW, 0, 0, TimeSlot, TagUID)
        End Function

        ''' <summary>
        ''' Delegates to the UInt32 overload, then serialises the blocks with a default ByteWriter,
        ''' four bytes per block. BlockData is Nothing on failure.
        ''' </summary>
        Public Function C270ReadBlocks(ByVal ReadType As C270ReadType, ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByVal TimeSlot As Byte, ByRef BlockData As Byte()) As Boolean
            Dim Success As Boolean = False
            Dim Blocks As UInt32() = Nothing
            BlockData = Nothing

            If C270ReadBlocks(ReadType, FirstBlock, NumBlocks, FamilyCode, ApplicationNumber, TimeSlot, Blocks) Then
                Dim bw As New ByteWriter
                bw.Write(Blocks)
                BlockData = bw.Data
                Success = True
            End If

            Return Success
        End Function

        'A31   - C270 - READ BLOCKS
        Public Function C270ReadBlocks(ByVal ReadType As C270ReadType, ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByVal TimeSlot As Byte, ByRef BlockData As UInt32()) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA31)
            Dim rsp As S002Response = Nothing

            ' Undefined read types throw. FirstBlock + NumBlocks - 1 above 15 also throws, so only
            ' blocks 0 to 15 can be addressed; first block 14 with 3 blocks is refused.
            If Not [Enum].IsDefined(GetType(C270ReadType), ReadType) Then Throw New ArgumentException("Invalid ICode Read Type", "ReadType")
            If NumBlocks < 0 Then Throw New ArgumentException("Number of Blocks Can NOT be Negative", "NumBlocks")
            If FirstBlock + NumBlocks - 1 > 15 Then Throw New ArgumentException("Invalid First Block, Number of Block Combination")

            BlockData = Nothing
            Dim bw As New ByteWriter(False)
            bw.Write(FirstBlock)
            bw.Write(NumBlocks)
            ' The payload is the first block and count, then one time-slot byte for SelectedRW, or
            ' family and application bytes for UnselectedRW. Any other defined read type sends
            ' just the first two bytes.
            If ReadType = C270ReadType.SelectedRW Then
                bw.Write(TimeSlot)
            ElseIf ReadType = C270ReadType.UnselectedRW Then
                bw.Write(FamilyCode)
                bw.Write(ApplicationNumber)
            End If
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.IsError Then
                    mError = CByte(rsp.ErrId)
                ElseIf rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = NumBlocks * 4 Then
                    Dim br As New ByteReader(rsp.Data(0))
                    BlockData = br.ReadUInt32Array(NumBlocks)
                    Success = True
                End If
            End If

            Return Success
        End Function

        Public Function C270UnselectedReadBlocks(ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByRef BlockData As Byte()) As Boolean
            ' These four wrappers fix the read type and zero the fields that type does not send.
            ' Passing a Byte() or UInt32() output picks the matching C270ReadBlocks overload.
            Return C270ReadBlocks(C270ReadType.UnselectedRW, FirstBlock, NumBlocks, FamilyCode, ApplicationNumber, 0, BlockData)
        End Function

        Public Function C270UnselectedReadBlocks(ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByRef BlockData As UInt32()) As Boolean
            Return C270ReadBlocks(C270ReadType.UnselectedRW, FirstBlock, NumBlocks, FamilyCode, ApplicationNumber, 0, BlockData)
        End Function

        Public Function C270SelectedReadBlocks(ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByVal TimeSlot As Byte, ByRef BlockData As Byte()) As Boolean
            Return C270ReadBlocks(C270ReadType.SelectedRW, FirstBlock, NumBlocks, 0, 0, TimeSlot, BlockData)
        End Function

        Public Function C270SelectedReadBlocks(ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, ByVal TimeSlot As Byte, ByRef BlockData As UInt32()) As Boolean
            Return C270ReadBlocks(C270ReadType.SelectedRW, FirstBlock, NumBlocks, 0, 0, TimeSlot, BlockData)
        End Function

        'A32   - C270 - SELECT - Select Chips For Application
        Public Function C270Select(ByVal FamilyCode As Byte, ByVal ApplicationNumber As Byte, ByVal MaxTimeSlots As Byte, ByRef UsedTimeSlots As UInt16, ByRef UnselectedChips As Byte, ByRef TotalTags As Integer) As Boolean
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA32)
            Dim rsp As S002Response = Nothing

            ' IsConnected is checked before the transport-only check in TxCmdRxRsp. It also needs
            ' the identity query to have succeeded, so it throws in cases where TxCmdRxRsp alone
            ' would proceed.
            If Not IsConnected Then Throw New InvalidOperationException("Reader is Not Connected")

            ' Only 1, 4, 8 or 16 slots are accepted. The outputs are zeroed before anything is
            ' sent, so they read 0 after a failed exchange.
            Select Case MaxTimeSlots
                Case 1, 4, 8, 16 'Valid Time Slots
                    UsedTimeSlots = 0
                    UnselectedChips = 0
                    TotalTags = 0

                Case Else
                    Throw New ArgumentException("Invalid MaxTimeSlots. Must Be 1,4,8, or 16", "MaxTimeSlots")
            End Select

            Dim bw As New ByteWriter(False)
            bw.Write(FamilyCode)
            bw.Write(ApplicationNumber)
            bw.Write(MaxTimeSlots)
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If Not (rsp.IsError) Then
                    If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 3 Then
                        ' The reply is three bytes: a 16-bit mask of the time slots holding tags,
                        ' then the count of unselected chips.
                        Dim br As New ByteReader(rsp.Data(0))

                        'Check For Tags In Each Time Slot
                        UsedTimeSlots = br.ReadUInt16
                        UnselectedChips = br.ReadByte

                        Success = True
                    End If
                Else
                    mError = CByte(rsp.ErrId)
                End If
            End If

            'Count Total Tags
            If Success Then
                TotalTags = 0
                ' TotalTags counts the set bits of the mask, one per occupied slot. For example,
                ' mask 0x0013 has bits 0, 1 and 4 set, giving 3.
                For B As Integer = 0 To 15
                    If (UsedTimeSlots And (1 << B)) > 0 Then
                        TotalTags += 1
                    End If
                Next
            End If

            Return Success
        End Function

        'API
        Public Function C270WriteBlock(ByVal Block As Byte, ByRef TimeSlotsToWrite As UInt16, ByVal BlockData As Byte(), ByRef TimeSlotsWritten As UInt16) As Boolean
            ' Requires exactly four bytes, read into one UInt32 by ByteReader and passed to the
            ' numeric overload. TimeSlotsToWrite is passed on without change.
            If BlockData Is Nothing OrElse BlockData.Length <> 4 Then Throw New ArgumentException("Invalide Blockdata Length; Must be Length 4", "Blockdata")

            Dim BData As UInt32

            Dim br As New ByteReader(BlockData)
            BData = br.ReadUInt32

            Return C270WriteBlock(Block, TimeSlotsToWrite, BData, TimeSlotsWritten)
        End Function

        'A34 - C270 - WRITE TIME SLOTS
        Public Function C270WriteBlock(ByVal Block As Byte, ByVal TimeSlotstoWrite As UInt16, ByVal BlockData As UInt32, ByRef TimeSlotsWritten As UInt16) As Boolean
            Dim success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA34)
            Dim rsp As S002Response = Nothing

            If Not IsConnected Then Throw New InvalidOperationException("Reader is Not Connected")

            'Validate Block - Can Not Write To Block 0 Of Block 1 ( UIDs)
            'Legal Blocks Are 2-6
            If Block <= 1 Then Throw New ArgumentException("Can Not write to Block 0 or Block 1", "Block")

            Dim bw As New ByteWriter(False)
            ' The payload is the block byte, the four data bytes, then the 16-bit mask of time
            ' slots to write, in that order.
            bw.Write(Block) 'Must Write To Block 2-6
            bw.Write(BlockData) '4 Bytes Of Data
            bw.Write(TimeSlotstoWrite) 'Time Slots To Write
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If Not (rsp.IsError) Then
                    If rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 2 Then
                        Dim br As New ByteReader(rsp.Data(0))
                        'A34 - Response On SA34 Command, 2 Bytes To Read - TimeSlotsWritten
                        TimeSlotsWritten = br.ReadUInt16
                        ' Success requires the reported mask to equal the requested one exactly.
                        ' For example, asking for 0x0005 and getting back 0x0001 returns False,
                        ' but TimeSlotsWritten still reports 0x0001.
                        success = TimeSlotsWritten = TimeSlotstoWrite
                    End If
                Else
                    mError = CByte(rsp.ErrId)
                End If
            End If

            Return success
        End Function


#End Region

#End Region

#Region "S002 I-Code 2 ISO Like Commands"

        'A35   - C270 - REFRESH - The Refresh command includes reading and writing of the reserved time slots,
        'Withdrawn Quiet tags of different families, the number of chips (tags) present in all time slots, 
        'The last time slot of chip (tag) collision of each read.  Tags Not Quiet Can Be Enumerated by Reading The Frame ID
        'Use this command for RF to wake up a Quiet I-Code1 Tag From A Quiet State
        Public Function C270Refresh(ByRef TimeSlotsToRefresh As UInt16, ByVal RefreshAction As C270RefreshAction, ByRef ReservedTimeSlots As UInt16, ByRef QuietProtectionMask As UInt16, ByRef TimeSlotsWithChips As UInt16, ByRef CollisionTimeSlot As UInt16) As Boolean
            'C270 Library 1.31 MANUAL
            Dim Success As Boolean = False
            Dim cmd As New S002Command(CommandId.SA33)
            Dim rsp As S002Response = Nothing

            ' The outputs are zeroed before the connection check, so they read 0 even when that
            ' check throws. TimeSlotsToRefresh is passed ByRef but never changed here.
            ReservedTimeSlots = 0
            QuietProtectionMask = 0
            TimeSlotsWithChips = 0
            CollisionTimeSlot = 0

            If Not IsConnected Then Throw New InvalidOperationException("Reader is Not Connected")

            Dim bw As New ByteWriter(False)
            ' The payload is the 16-bit slot mask followed by the refresh action as one byte.
            bw.Write(TimeSlotsToRefresh)
            bw.Write(CByte(RefreshAction))
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.IsError Then
                    mError = CByte(rsp.ErrId)
                ElseIf rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 8 Then
                    Dim br As New ByteReader(rsp.Data(0))

                    'Reserved Time Slots - Which Time Slots Are Reserved
                    'Or Not Reserved
                    ReservedTimeSlots = br.ReadUInt16

                    'Quiet Protection Mask
                    'Refresh - Allows Quiet Tags To Respond In Time Slots In Which They Where Found
                    'Reset Quiet - Enables All Quiet Tags To Respond Again
                    QuietProtectionMask = br.ReadUInt16

                    'Time Slots With Chips - Whether Time Slots Contain Chips And How Many
                    'Select Command Should Give Time Slot Information In Reserved Time Slots (Used Time Slots) value
                    TimeSlotsWithChips = br.ReadUInt16

                    'Collision Time Slot - shows When There Is A Collision. Abnormal Read Points
                    CollisionTimeSlot = br.ReadUInt16

                    Success = True
                End If
            End If

            Return Success
        End Function

        'A36 - C270 - RESET QUIET - Resets all Quiet tags to the active state
        Public Function C270ResetQuiet(ByRef ReservedTimeSlots As UInt16, ByRef QuietProtectionMask As UInt16, ByRef TimeSlotsWithChips As UInt16, ByRef CollisionTimeSlot As UInt16) As Boolean
            Dim Success As Boolean = False
            ' Uses the same eight-byte reply layout as C270Refresh, but the request carries no
            ' data.
            Dim cmd As New S002Command(CommandId.SA36)
            Dim rsp As S002Response = Nothing

            ReservedTimeSlots = 0
            QuietProtectionMask = 0
            TimeSlotsWithChips = 0
            CollisionTimeSlot = 0

            If Not IsConnected Then Throw New InvalidOperationException("Reader is Not Connected")

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.IsError Then
                    mError = CByte(rsp.ErrId)
                ElseIf rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 8 Then
                    Dim br As New ByteReader(rsp.Data(0))

                    'Reserved Time Slots - Which Time Slots Are Reserved
                    'Or Not Reserved
                    ReservedTimeSlots = br.ReadUInt16

                    'Quiet Protection Mask
                    'Refresh - Allows Quiet Tags To Respond In Time Slots In Which They Where Found
                    'Reset Quiet - Enables All Quiet Tags To Respond Again
                    QuietProtectionMask = br.ReadUInt16

                    'Time Slots With Chips - Whether Time Slots Contain Chips And How Many
                    'Select Command Should Give Time Slot Information In Reserved Time Slots (Used Time Slots) value
                    TimeSlotsWithChips = br.ReadUInt16

                    'Collision Time Slot - shows When There Is A Collision. Abnormal Read Points
                    CollisionTimeSlot = br.ReadUInt16

                    Success = True
                End If
            End If

            Return Success
        End Function

        'A38   - C270 - HALT - Will Quiet A Tag Until a Refresh or Reset quiet 
        Public Function C270Halt(ByVal TimeSlotsToHalt As UInt16, ByRef HaltedTimeSlots As UInt16) As Boolean
            Dim Success As Boolean = False
            ' Sends the 16-bit mask of slots to halt and reads back a 16-bit mask of the slots the
            ' reader halted. Unlike C270WriteBlock, a difference between the two masks is not
            ' treated as failure here.
            Dim cmd As New S002Command(CommandId.SA35)
            Dim rsp As S002Response = Nothing
            HaltedTimeSlots = 0

            If Not IsConnected Then Throw New InvalidOperationException("Reader is Not Connected")

            Dim bw As New ByteWriter(False)
            bw.Write(TimeSlotsToHalt) 'Time Slots To Halt
            cmd.SetData(bw.Data)

            If TxCmdRxRsp(cmd, rsp) Then
                If rsp.IsError Then
                    mError = CByte(rsp.ErrId)
                ElseIf rsp.Data IsNot Nothing AndAlso rsp.Data.Count = 1 AndAlso rsp.Data(0).Length = 2 Then
                    Dim br As New ByteReader(rsp.Data(0))
                    'Time Slots Halted Were Halted and will be ignored until refereshed
                    HaltedTimeSlots = br.ReadUInt16
                    Success = True
                End If
            End If

            Return Success
        End Function

#End Region

#Region "Private Interface"

        ''' <summary>
        ''' Returns the index of the lowest set bit; for example, 0x0028 has bits 3 and 5 set and
        ''' gives 3. An empty mask also returns 0, the same as a mask with only bit 0 set, so check
        ''' that the mask is non-zero first.
        ''' </summary>
        Public Shared Function GetFirstTimeSlot(ByVal UsedTimeSlots As UInt16) As Byte
            Dim FirstTimeSlot As Byte = 0
            For b As Byte = 0 To 15
                If (((UsedTimeSlots >> (b Mod 16)) And 1) = 1) Then
                    FirstTimeSlot = b
                    Exit For
                End If
            Next
            Return FirstTimeSlot
        End Function

        ''' <summary>
        ''' The single exchange behind every reader command: send, wait for one reply, then classify
        ''' it. It returns True only for a non-error reply whose ErrId byte equals the command's
        ''' FrameId, which ties the reply to this request. A mismatch sets mError to -9, which
        ''' ErrorMsg reports through its unknown-code text.
        ''' </summary>
        Private Function TxCmdRxRsp(ByVal Cmd As S002Command, ByRef Rsp As S002Response) As Boolean
            ' The transport check sits outside the Try, so this InvalidOperationException reaches
            ' the caller instead of becoming COMMPORTERROR.
            If Not (mStxE2.IsConnected) Then Throw New InvalidOperationException("Reader is Not Connected")

            Dim success As Boolean = False
            Rsp = Nothing
            ' An exception raised during send or receive is caught here. The function then returns
            ' False, Rsp may be Nothing, and mError is set to COMMPORTERROR.
            Try
                DebugPrintS00xPayload("Tx", Cmd)

                If mStxE2.TxCommand(Cmd) Then
                    ' When S002Response.TryCreate yields Nothing, the frame could not be turned
                    ' into a response, and that is recorded the same way as a port failure.
                    Rsp = S002Response.TryCreate(mStxE2.RxResponse(CMD_RESPONSE_TIME_OUT))
                    If (Rsp IsNot Nothing) Then
                        DebugPrintS00xPayload("Rx", Rsp)

                        If Not (Rsp.IsError) Then
                            If (CByte(Rsp.ErrId) = Cmd.FrameId) Then
                                mError = 0
                                success = True
                            Else
                                mError = -9
                            End If
                        Else
                            mError = CByte(Rsp.ErrId)
                        End If
                    Else
                        mError = COMMPORTERROR
                    End If
                Else
                    ' TxCommand returning False is recorded as COMMBUFFEREMPTY, which ErrorMsg
                    ' reports with the same text as a port error.
                    mError = COMMBUFFEREMPTY
                End If

            Catch ex As Exception
                mError = COMMPORTERROR
            End Try
            Return success
        End Function

        Private Shared Sub DebugPrintS00xPayload(ByVal Label As String, ByVal Frame As StxE2Frame)
        End Sub

        ''' <summary>
        ''' Decides from mReaderInfo whether a chip family's commands are offered. C210 and C240 are
        ''' refused on the S003 printer, C320 outside S003 readers, TagIT on S003 library and
        ''' standard readers, and ISO 15693 on S001 readers. Every other case returns True,
        ''' including C220, C270 and types with no Case at all.
        ''' </summary>
        Private Function CheckReader(ByVal TType As TagType) As Boolean
            Select Case TType
                ' Before UpdateReaderInfo fills mReaderInfo, ReaderType is Nothing and none of the
                ' S003 string tests can match.
                Case TagType.C210, TagType.C240 'C240, C210 Functions Are Not Available on the S003 Printer
                    If mReaderInfo.ReaderType = S003_PRINTER Then
                        Return False
                    End If
                Case TagType.C320 'C320 Function Is Only Available On S003 Readers
                    If mReaderInfo.S00xType <> S00xReader.S003 Then
                        Return False
                    End If
                Case TagType.TagIT 'TagIt Commands Are Not Available On S003 Library Or Standard Readers
                    If mReaderInfo.ReaderType = S003_LIBRARY Or mReaderInfo.ReaderType = S003_STANDARD Then
                        Return False
                    End If
                Case TagType.ISO15693 'S001 Reader IS Not Compatiable With Any ISO Commands
                    If mReaderInfo.S00xType = S00xReader.S001 Then
                        Return False
                    End If
                Case TagType.C220
                Case TagType.C270

            End Select

            Return True
        End Function

        ''' <summary>
        ''' Maps mError to text. It covers the negative local codes, the reader's error bytes, and
        ''' the 250 and 251 codes set by C240ClearAccessRights. Anything else, such as the -9 from a
        ''' FrameId mismatch, falls to the formatted unknown-code message.
        ''' </summary>
        Private Shared ReadOnly Property ErrorMsg(ByVal ErrCode As Integer) As String
            Get
                Select Case ErrCode
                    Case COMMSUCCESS
                        Return "Ok"
                    Case COMMPORTERROR
                        Return "Unable To Communicate With The Tag Reader.  Check Power As Well As All Cables."
                    Case COMMBUFFEREMPTY
                        Return "Unable To Communicate With The Tag Reader.  Check Power As Well As All Cables."
                    Case COMMFAILEDCRC
                        Return "Failed CRC-16 check"
                    Case COMMINVBUFSIZE
                        Return "Invalid Buffer Size. Must Use Buffer Size Of 223."
                    Case COMMANDNOTSUPPORTED
                        Return "Command Not Supported by This Reader"
                    Case COMMINVPAR
                        Return "Invalid Parameter"
                    Case COMMREADERERROR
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
        ''' Decodes the ISO status byte that ISOCmdExec stores. It reads the same mError as
        ''' ErrorMsg, so its text matches the code only after an ISO status was the last thing
        ''' written there.
        ''' </summary>
        Private Shared ReadOnly Property ISOCmdExecErrorMsg(ByVal ErrorCode As Integer) As String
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
                        Return "Unkown ISO Error Code: " & ErrorCode
                End Select
            End Get
        End Property

#End Region

#Region "Properties"

        Public ReadOnly Property IsConnected() As Boolean
            Get
                ' Requires the transport object, its connected flag and mConnectionStatus. The
                ' last of these is True only after a Connect whose identity query succeeded.
                If mStxE2 Is Nothing OrElse Not (mStxE2.IsConnected) OrElse Not (mConnectionStatus) Then Return False
                Return True
            End Get
        End Property

        Public ReadOnly Property LastStatusCode() As Integer
            Get
                ' The raw status from the latest exchange; LastStatusMessage and
                ' LastISOCMDStatusMessage turn it into text.
                Return mError
            End Get
        End Property

        Public ReadOnly Property LastStatusMessage() As String
            Get
                Return S002Comm.ErrorMsg(mError)
            End Get
        End Property

        Public ReadOnly Property LastISOCMDStatusMessage() As String
            Get
                Return S002Comm.ISOCmdExecErrorMsg(mError)
            End Get
        End Property

        Public ReadOnly Property FirmWareVersion() As String
            Get
                If Not (IsConnected) Then Return "0.0.0"
                ' Appends the family byte in decimal to the two-part version, so version 2.5 with
                ' family byte 2 reads 2.5.2. When not connected, 0.0.0 is returned.
                Return mReaderInfo.Version & "." & CByte(mReaderInfo.S00xType)
            End Get
        End Property

        Public ReadOnly Property ReaderIdentification() As String
            Get
                If Not (IsConnected) Then Return ""
                ' Empty when not connected; otherwise the ASCII model string decoded from the SA96
                ' reply.
                Return mReaderInfo.ReaderType
            End Get
        End Property

#End Region

    End Class

End Namespace
