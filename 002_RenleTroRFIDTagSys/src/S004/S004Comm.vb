' Drives an S004 RFID reader over an StxE2 link and exposes ISO15693 tag operations on top of it.
' Each public call builds an S004Command, often wrapping an ISO15693Command whose payload is
' assembled with ByteWriter. It then sends it through TxCmdRxRsp, which transmits the command,
' waits for one response and records a status byte in mError. Connect must succeed first: it opens
' the link and then identifies the reader, and IsConnected stays False until that identification
' works. Most tag methods come in public pairs, one with a UID and one without, that share one
' private worker taking a WithUID switch.
Imports System.Text
Imports RenleTro.RFID.ISO15693
Imports RenleTro.RFID.TagSys.S004
Imports RenleTro.Communications
Imports RenleTro.Utility
Namespace S004
''' <summary>
''' Holds one StxE2 link and one status code for all calls, so every operation on an instance shares
''' mError and the connection state.
''' </summary>
Public Class S004Comm

#Region " VARIABLES "

    ''' <summary>
    ''' Used as the optional default for the serial Connect overload and as the starting value of
    ''' mBaudRate.
    ''' </summary>
    Public Const DEFAULT_BAUD_RATE As Integer = 115200
    ''' <summary>
    ''' The single link object that every exchange goes through; TxCmdRxRsp refuses to send unless
    ''' it reports a connection.
    ''' </summary>
    Private mStxE2 As New StxE2

    ''' <summary>
    ''' Passed to RxResponse on every exchange as its wait limit.
    ''' </summary>
    Private CMD_RESPONSE_TIME_OUT As Integer = 1000
    Private CMD_FRAME_TYPE As StxE2Frame.StxE2FrameType = StxE2Frame.StxE2FrameType.STANDARD

    ''' <summary>
    ''' True only after the link opened and the reader answered the identification request;
    ''' IsConnected requires it as well as the link state.
    ''' </summary>
    Private mConnectionStatus As Boolean = False
    Private mReaderInfo As ReaderID    'Reader Identification
    Private mBaudRate As Integer = DEFAULT_BAUD_RATE
    ''' <summary>
    ''' Status of the most recent operation: 0 after a good exchange, otherwise a reader or tag
    ''' error id or a local code set in TxCmdRxRsp or ISOCmdExec. Read through LastStatusCode and
    ''' LastStatusMessage.
    ''' </summary>
    Private mError As Byte

    Dim TT As TagType


#End Region


#Region " CONNECTIONS "

    ''' <summary>
    ''' Attaches to an already built byte stream, then identifies the reader; the connection counts
    ''' only if that identification succeeds.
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
    ''' Opens the named serial port at 8 data bits, no parity and one stop bit, then identifies the
    ''' reader the same way as the stream overload.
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
    ''' Turns the RF field off before closing, but only while IsConnected holds. Each step swallows
    ''' its own exceptions, so a failed RF command never keeps the link from closing.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If IsConnected Then TurnRFOff()
        Catch ex As Exception
        End Try
        Try
            mStxE2.Disconnect()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gets and Updates the Reader's Information
    ''' </summary>
    Public Function UpdateReaderInfo() As Boolean
        ' Works during Connect because TxCmdRxRsp checks only the link, not mConnectionStatus. A
        ' reply counts only when it holds exactly one 9-byte data block; anything else leaves
        ' mReaderInfo unchanged and returns False.
        Dim oCmd As S004Command
        Dim bRV As Boolean = False
        oCmd = New S004Command(CommandId.GetOEMandModelInfo)

        Dim oRsp As S004Response = Nothing
        If TxCmdRxRsp(oCmd, oRsp) AndAlso oRsp.Data IsNot Nothing AndAlso _
             oRsp.Data.Count = 1 AndAlso oRsp.Data(0).Length = 9 Then
            ' Resets both fields before filling them. Bytes 0 and 1 become the version text, e.g.
            ' bytes 2 and 15 give "2.15"; bytes 2 to 8 are read as seven ASCII characters for the
            ' reader type.
            mReaderInfo = Nothing
            mReaderInfo.FWVersion = String.Format("{0}.{1}", oRsp.Data(0)(0), oRsp.Data(0)(1))
            mReaderInfo.ReaderType = Encoding.ASCII.GetString(oRsp.Data(0), 2, 7)
            bRV = True
        End If
        Return bRV
    End Function

    ''' <summary>
    ''' Returns only whether the exchange succeeded; the response body is not read.
    ''' </summary>
    Public Function ResetReader() As Boolean
        Dim oCmd As New S004Command(CommandId.ResetReader)
        Dim oRsp As S004Response = Nothing
        Return TxCmdRxRsp(oCmd, oRsp)
    End Function

    ''' <summary>
    ''' Sends no payload and reads no data; the result is just the exchange outcome.
    ''' </summary>
    Public Function TurnRFOn() As Boolean
        Dim oCmd As New S004Command(CommandId.TurnRFOn)
        Dim oRsp As S004Response = Nothing
        Return TxCmdRxRsp(oCmd, oRsp)
    End Function
    ''' <summary>
    ''' Disconnect calls this first while still connected.
    ''' </summary>
    Public Function TurnRFOff() As Boolean
        Dim oCmd As New S004Command(CommandId.TurnRFOff)
        Dim oRsp As S004Response = Nothing
        Return TxCmdRxRsp(oCmd, oRsp)
    End Function
    ''' <summary>
    ''' Detects Chip Types
    ''' </summary>
    ''' <param name="Mode">Detection Mode </param>
    ''' <remarks>When Mode = DetectionMode.DoNotReadID, the result out parameter RFTagType has 
    ''' the number of chip types. When Mode = DetectionMode.ReadID, it has the first chip type's first byte </remarks>
    Public Function DetectChipType(ByVal Mode As DetectionMode, ByRef RFTagType As TagType) As Boolean
        Dim bRV As Boolean = False
        Dim oCmd As New S004Command(CommandId.SearchCard)
        Dim oRsp As S004Response = Nothing

        ' Set to NoTag up front, so any failed or malformed reply leaves the caller with NoTag.
        RFTagType = TagType.NoTag
        Dim w As New ByteWriter(False)
        ' The mode byte is the whole command payload.
        w.Write(CByte(Mode))
        oCmd.SetData(w.Data)
        If TxCmdRxRsp(oCmd, oRsp) Then
            If Not oRsp.IsError Then
                If oRsp.Data IsNot Nothing AndAlso oRsp.Data.Count = 1 Then
                    If Mode = DetectionMode.DoNotReadID Then
                        ' In DoNotReadID mode only a single-byte reply is accepted; a longer one
                        ' returns False.
                        If (oRsp.Data(0).Length = 1) Then
                            RFTagType = oRsp.Data(0)(0)
                            bRV = True
                        End If

                    ElseIf oRsp.Data(0).Length > 1 Then
                        ' In ReadID mode any reply longer than one byte is accepted and only its
                        ' first byte is kept; the branches below take no further action for any
                        ' tag type.
                        RFTagType = oRsp.Data(0)(0)
                        bRV = True
                        Select Case RFTagType

                            Case TagType.C218
                            Case TagType.C219
                            Case TagType.EPC
                            Case TagType.ISO15693, TagType.C270

                            Case TagType.UID

                        End Select

                    End If
                End If
            Else
                ' The reader's error id is kept for LastStatusCode.
                mError = oRsp.ErrId
            End If
        End If
        Return bRV
    End Function
    ''' <summary>
    ''' Execute an ISO15693 Command
    ''' </summary>
    ''' <param name="CommandFlags">RF On/Timeout</param>
    ''' <param name="ISOCmd">Command Structure</param>
    ''' <param name="Response">Out param (returned value)</param>
    Public Function ISOCmdExec(ByVal CommandFlags As S004ISO15693CommandFlags, _
                                    ByVal ISOCmd As RenleTro.RFID.ISO15693.ISO15693Command, _
                                    ByRef Response As RenleTro.RFID.ISO15693.ISO15693Response) _
                                    As Boolean

        Dim bRV As Boolean = False
        ' Wraps the ISO request in an Iso15693SendCmd frame laid out as reader flag byte, ISO flag
        ' byte, ISO command id, then the ISO payload.
        Dim oS004Cmd As New S004Command(CommandId.Iso15693SendCmd)
        Dim oS004Rsp As S004Response = Nothing
        Dim w As New ByteWriter(False)

        w.Write(CByte(CommandFlags))
        w.Write(CByte(ISOCmd.Flags))
        w.Write(ISOCmd.CmdId)
        w.Write(ISOCmd.Data)

        oS004Cmd.SetData(w.Data)
        If TxCmdRxRsp(oS004Cmd, oS004Rsp) Then
            If oS004Rsp.Data IsNot Nothing AndAlso oS004Rsp.Data.Count = 1 Then
                ' Inventory replies start with a status byte. A 0 means the ISO response follows
                ' from offset 1 and is parsed without it; any other value is stored in mError and
                ' the call returns False. Other requests parse the whole block.
                If (ISOCmd.Flags And RequestFlags.Inventory) = RequestFlags.Inventory Then
                    If oS004Rsp.Data(0)(0) = 0 Then
                        Response = ISO15693Response.TryParse(oS004Rsp.Data(0), 1, oS004Rsp.Data(0).Length - 1)
                        bRV = True
                    Else
                        mError = oS004Rsp.Data(0)(0)
                    End If
                Else
                    Response = ISO15693Response.TryParse(oS004Rsp.Data(0))
                    bRV = True
                End If
            Else
                ' No ISO response came back, so there is nothing for the caller to read.
                mError = 1
            End If
        End If
        Return bRV
    End Function

    ''' <summary>
    ''' Perform an ISO15693 Inventory
    ''' </summary>
    ''' <remarks>This outputs a list of ISO15693-compliant tags. Each TagInfo Structure has UID, DSFID and InformationFlag.</remarks>
    Public Function ISOInventory(ByRef TagList As List(Of TagInfo)) As Boolean
        ' Builds the inventory frame itself instead of calling ISOCmdExec, because the reply can
        ' hold several tag records, one per data block, while ISOCmdExec accepts exactly one
        ' block.
        Dim bRV As Boolean = False

        Dim ISOCmd As New ISO15693Command(RequestFlags.Inventory Or RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.Inventory)
        TagList = New List(Of TagInfo)
        Dim w As New ByteWriter(True)
        w.Write(CByte(0))   'Slot Number 0
        ISOCmd.SetData(w.Data)

        Dim oS004Cmd As New S004Command(CommandId.Iso15693SendCmd)
        Dim oS004Rsp As S004Response = Nothing
        w = New ByteWriter(False)
        ' A literal 4 is written where ISOCmdExec would put the S004ISO15693CommandFlags byte.
        w.Write(CByte(4))
        w.Write(CByte(ISOCmd.Flags))
        w.Write(ISOCmd.CmdId)
        w.Write(ISOCmd.Data)

        oS004Cmd.SetData(w.Data)
        If TxCmdRxRsp(oS004Cmd, oS004Rsp) Then
            If oS004Rsp.IsError Then
                mError = oS004Rsp.ErrId
            ElseIf oS004Rsp.Data IsNot Nothing AndAlso oS004Rsp.Data.Count > 0 Then
                Dim Tag As Byte()
                For Each Tag In oS004Rsp.Data
                    ' A record is kept only when the low four bits of its first byte are zero.
                    ' Byte 1 is the information flag, byte 2 the DSFID, and bytes 3 to 10 the UID,
                    ' read by BitConverter in the machine's byte order. Other records are skipped
                    ' silently.
                    If (Tag(0) And &HF) = 0 Then
                        Dim ti As New TagInfo
                        ti.InformationFlag = Tag(1)
                        ti.DSFID = Tag(2)
                        ti.UID = BitConverter.ToUInt64(Tag, 3)
                        TagList.Add(ti)
                    End If
                Next Tag
                ' True whenever data came back, even if every record was skipped and TagList is
                ' empty.
                bRV = True
            End If
        End If
        Return bRV
    End Function
    ''' <summary>
    ''' Unlike the TagInfo overload, TagList is assigned only when at least one tag was found; with
    ''' no tags it returns False and the caller's list is left as passed.
    ''' </summary>
    Public Function ISOInventory(ByRef TagList As List(Of ULong)) As Boolean
        Dim bRV As Boolean = False
        Dim TagInfoList As List(Of TagInfo) = Nothing
        If ISOInventory(TagInfoList) Then
            If TagInfoList IsNot Nothing AndAlso TagInfoList.Count > 0 Then
                TagList = New List(Of ULong)
                Dim t As TagInfo
                For Each t In TagInfoList
                    TagList.Add(t.UID)
                Next t
                bRV = True
            End If
        End If
        Return bRV
    End Function
    ''' <summary>
    ''' Get the Tag's System Information
    ''' </summary>
    ''' <param name="ISOTagInfo">Out param to store Tag Info data</param>
    ''' <remarks>Tag's must be exactly ISO15693 compliant</remarks>
    Public Function ISOGetSystemInfo(ByRef ISOTagInfo As TagInfo) As Boolean
        Dim bRV As Boolean = False
        ' Sent without AddressFlag or UID. Read requests like this pass only WaitReply to the
        ' reader, while write and lock requests below add WriteRequest.
        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.GetSystemInfo)
        Dim oISORsp As ISO15693Response = Nothing
        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply, oISOCmd, oISORsp) Then
            If Not oISORsp.IsError Then
                ISOTagInfo = ISO15693.TagInfo.TryParse(oISORsp)
                bRV = True
            Else
                mError = oISORsp.ErrId
            End If
        End If
        Return bRV
    End Function

    ''' <summary>
    ''' Both public overloads route to the private worker: this one sends no UID, and the other sets
    ''' WithUID so the UID is written first and AddressFlag is set.
    ''' </summary>
    Public Function ISOGetMultipleBlockSecurityStatus(ByVal FirstBlockNumber As Byte, ByVal NumberOfBlocks As Byte, ByRef BlockStatus As Byte()) As Boolean
        Return ISOGetMultipleBlockSecurityStatus(0, FirstBlockNumber, NumberOfBlocks, BlockStatus, False)
    End Function
    Public Function ISOGetMultipleBlockSecurityStatus(ByVal UID As ULong, ByVal FirstBlockNumber As Byte, ByVal NumberOfBlocks As Byte, ByRef BlockStatus As Byte()) As Boolean
        Return ISOGetMultipleBlockSecurityStatus(UID, FirstBlockNumber, NumberOfBlocks, BlockStatus, True)
    End Function

    ''' <summary>
    ''' Validates the range before sending: zero blocks throws, and so does a range past 255, e.g.
    ''' first block 250 with 6 blocks gives 256. The count is sent as NumberOfBlocks minus one.
    ''' </summary>
    Private Function ISOGetMultipleBlockSecurityStatus(ByVal UID As ULong, ByVal FirstBlockNumber As Byte, _
                                                     ByVal NumberofBlocks As Byte, ByRef BlockStatus As Byte(), _
                                                     ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False
        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.GetMultipleBlockSecurityStatus)
        Dim oISORsp As ISO15693Response = Nothing
        If NumberofBlocks = 0 Then Throw New ArgumentException("Invalid Number of Blocks", "NumberOfBlocks")
        If CInt(FirstBlockNumber) + NumberofBlocks > 255 Then Throw New ArgumentException("Invalid Combination of First Block and Number of Blocks", "FirstBlock, NumberOfBlocks")

        BlockStatus = Nothing
        Dim w As New ByteWriter(True)

        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = (oISOCmd.Flags Or ISO15693.RequestFlags.AddressFlag)
        End If
        w.Write(FirstBlockNumber)
        w.Write(CByte(NumberofBlocks - 1))
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                ' The reply must be exactly NumberofBlocks + 6 bytes, and the status bytes are the
                ' tail from offset 6, one per block; e.g. 4 blocks need 10 bytes and copy bytes 6
                ' to 9. Any other length returns False with BlockStatus Nothing.
                If oISORsp.Data.Length = NumberofBlocks + 6 Then
                    ReDim BlockStatus(NumberofBlocks - 1)
                    Array.Copy(oISORsp.Data, 6, BlockStatus, 0, NumberofBlocks)
                    bRV = True
                End If
            End If
        End If

        Return bRV
    End Function
    Public Function ISOLockBlock(ByVal UID As ULong, ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOLockBlock(UID, BlockNumber, WriteOptionFlag, True)
    End Function
    Public Function ISOLockBlock(ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOLockBlock(0, BlockNumber, WriteOptionFlag, False)
    End Function
    ''' <summary>
    ''' The UID, when used, precedes the block number. With WriteOptionFlag the OptionFlag is set
    ''' and the byte &amp;H3F is appended after the block number.
    ''' </summary>
    Private Function ISOLockBlock(ByVal UID As ULong, ByVal BlockNumber As Byte, ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.LockBlock)
        Dim oISORsp As ISO15693Response = Nothing

        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or ISO15693.RequestFlags.AddressFlag
        End If
        w.Write(BlockNumber)
        If WriteOptionFlag Then
            oISOCmd.Flags = oISOCmd.Flags Or ISO15693.RequestFlags.OptionFlag
            w.Write(CByte(&H3F))
        End If

        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                bRV = True
            End If
        End If
        Return bRV
    End Function

    Public Function ISOReadSingleBlock(ByVal BlockNumber As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
        Return ISOReadSingleBlock(0, BlockNumber, BlockData, BlockSize, False)
    End Function
    Public Function ISOReadSingleBlock(ByVal UID As ULong, ByVal BlockNumber As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
        Return ISOReadSingleBlock(UID, BlockNumber, BlockData, BlockSize, True)
    End Function
    ''' <summary>
    ''' BlockData is cleared first, so any failure leaves it Nothing. The reply must be exactly
    ''' BlockSize bytes.
    ''' </summary>
    Private Function ISOReadSingleBlock(ByVal UID As ULong, ByVal BlockNumber As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte, _
                                       ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.ReadSingleBlock)
        Dim oISORsp As ISO15693Response = Nothing

        BlockData = Nothing
        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.AddressFlag
        End If
        w.Write(BlockNumber)
        oISOCmd.SetData(w.Data)
        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                If oISORsp.Data IsNot Nothing AndAlso oISORsp.Data.Length = BlockSize Then
                    ReDim BlockData(BlockSize - 1)
                    Array.Copy(oISORsp.Data, 0, BlockData, 0, BlockSize)
                    ' The copied bytes are reversed before returning, e.g. a reply 01 02 03 04
                    ' becomes 04 03 02 01; ISOReadMultipleBlocks does not reverse its data.
                    Array.Reverse(BlockData)
                    bRV = True
                End If
            End If
        End If
        Return bRV
    End Function

    Public Function ISOReadMultipleBlocks(ByVal UID As ULong, ByVal FirstBlock As Byte, _
                     ByVal NumBlocks As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
        Return ISOReadMultipleBlocks(UID, FirstBlock, NumBlocks, BlockData, BlockSize, True)
    End Function
    Public Function ISOReadMultipleBlocks(ByVal FirstBlock As Byte, _
                     ByVal NumBlocks As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte) As Boolean
        Return ISOReadMultipleBlocks(0, FirstBlock, NumBlocks, BlockData, BlockSize, False)
    End Function

    Private Function ISOReadMultipleBlocks(ByVal UID As ULong, ByVal FirstBlock As Byte, ByVal NumBlocks As Byte, _
                    ByRef BlockData As Byte(), ByVal BlockSize As Byte, ByVal WithUID As Boolean) As Boolean

        Dim bRV As Boolean = False
        ' One read is capped at 72 bytes' worth of whole blocks, e.g. BlockSize 4 allows 18 blocks
        ' and BlockSize 32 allows 2. A BlockSize of 0 throws DivideByZeroException here.
        Dim MaxBlocks As Integer = 72 \ BlockSize

        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.ReadMultipleBlocks)
        Dim oISORsp As ISO15693Response = Nothing
        If NumBlocks > MaxBlocks Then Throw New ArgumentOutOfRangeException("NumBlocks", NumBlocks, "Can Not Exceed: " & MaxBlocks & " For this BlockSize")

        BlockData = Nothing

        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.AddressFlag
        End If
        w.Write(FirstBlock)
        ' The count goes out as NumBlocks minus one, so NumBlocks 0 makes CByte(-1) throw
        ' OverflowException.
        w.Write(CByte(NumBlocks - 1))
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                ' The reply is taken only if its length is exactly NumBlocks times BlockSize, and
                ' it is copied in received order.
                If oISORsp.Data IsNot Nothing AndAlso oISORsp.Data.Length = NumBlocks * BlockSize Then
                    ReDim BlockData(NumBlocks * BlockSize - 1)
                    Array.Copy(oISORsp.Data, 0, BlockData, 0, NumBlocks * BlockSize)
                    bRV = True
                End If
            End If
        End If
        Return bRV
    End Function

    Public Function ISOWriteSingleBlock(ByVal UID As ULong, ByVal BlockNumber As Byte, _
                        ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteSingleBlock(UID, BlockNumber, BlockData, BlockSize, WriteOptionFlag, True)
    End Function
    Public Function ISOWriteSingleBlock(ByVal BlockNumber As Byte, _
                        ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteSingleBlock(0, BlockNumber, BlockData, BlockSize, WriteOptionFlag, False)
    End Function

    Private Function ISOWriteSingleBlock(ByVal UID As ULong, ByVal BlockNumber As Byte, _
                        ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.WriteSingleBlock)
        Dim oISORsp As ISO15693Response = Nothing

        ' ReDim Preserve on the ByVal parameter builds a new local array cut or zero-padded to
        ' BlockSize, so the caller's array is not changed.
        ReDim Preserve BlockData(BlockSize - 1)
        Dim w As New ByteWriter(True)

        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or ISO15693.RequestFlags.AddressFlag
        End If
        w.Write(BlockNumber)
        w.Write(BlockData)
        ' With WriteOptionFlag the byte &H3F follows the block data.
        If WriteOptionFlag Then
            oISOCmd.Flags = oISOCmd.Flags Or ISO15693.RequestFlags.OptionFlag
            w.Write(CByte(&H3F))
        End If
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                bRV = True
            End If
        End If
        Return bRV
    End Function

    Private Function ISOWriteMultipleBlocks(ByVal UID As ULong, ByVal FirstBlockNumber As Byte, _
            ByVal NumberofBlocks As Byte, ByVal BlockData As Byte(), ByVal WriteOptionFlag As Boolean, _
            ByVal BlockSize As Byte) As Boolean

        Dim bRV As Boolean = False
        ' Always addresses a tag by UID, and BlockData is cut or padded to NumberofBlocks times
        ' BlockSize. The ISOCmdExec result is returned directly, so mError is not set from the
        ' tag's own error flag here.
        Dim oISOCmd As New ISO15693Command(RequestFlags.AddressFlag Or RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.WriteMultipleBlocks)
        Dim oISORsp As ISO15693Response = Nothing

        If WriteOptionFlag Then oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.OptionFlag

        ReDim Preserve BlockData(CInt(NumberofBlocks) * BlockSize - 1)
        Dim w As New ByteWriter(True)
        w.Write(UID)
        w.Write(FirstBlockNumber)
        w.Write(CByte(NumberofBlocks - 1))
        w.Write(BlockData)
        oISOCmd.SetData(w.Data)

        Return ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp)
    End Function

#Region " METHODS NOT DIRECTLY IN ISO str "

    Public Function ISOReadTagBuffer(ByVal UID As ULong, _
                   ByVal StartBlock As Byte, ByVal BlocksToRead As Byte, ByRef BlockData As Byte(), _
                   ByVal BlockSize As Byte) As Boolean
        Return ISOReadTagBuffer(UID, StartBlock, BlocksToRead, BlockData, BlockSize, True)
    End Function
    Public Function ISOReadTagBuffer(ByVal StartBlock As Byte, ByVal BlocksToRead As Byte, ByRef BlockData As Byte(), _
                   ByVal BlockSize As Byte) As Boolean
        Return ISOReadTagBuffer(0, StartBlock, BlocksToRead, BlockData, BlockSize, False)
    End Function

    Private Function ISOReadTagBuffer(ByVal UID As ULong, ByVal StartBlock As Byte, _
             ByVal BlocksToRead As Byte, ByRef BlockData As Byte(), ByVal BlockSize As Byte, ByVal WithUID As Boolean) As Boolean


        BlockData = Nothing
        ' Splits the range into chunks of at most 72 \ BlockSize blocks and copies each chunk to
        ' its offset in TempData. E.g. StartBlock 10, 40 blocks, BlockSize 4: chunks start at 10,
        ' 28 and 46 with 18, 18 and 4 blocks, copied to offsets 0, 72 and 144.
        Dim MaxBlocksToRx As Integer = 72 \ BlockSize
        Dim TempData(((CInt(BlocksToRead) * BlockSize) - 1)) As Byte
        Dim StopBlock As Integer = (CInt(StartBlock) + BlocksToRead) - 1
        For Blk As Integer = StartBlock To StopBlock Step MaxBlocksToRx
            Dim NumBlocks As Integer = MaxBlocksToRx
            ' Shortens the last chunk so it ends exactly on StopBlock.
            If Blk + MaxBlocksToRx - 1 > StopBlock Then NumBlocks = StopBlock - Blk + 1
            Dim TempBlockData(NumBlocks * BlockSize - 1) As Byte
            ' Blk and NumBlocks are narrowed to Byte for the call, so a range running past block
            ' 255 throws OverflowException. A failed chunk returns False with BlockData still
            ' Nothing, and data from earlier chunks is discarded.
            If Not ISOReadMultipleBlocks(UID, Blk, NumBlocks, TempBlockData, BlockSize, WithUID) Then
                Return False
            End If
            Dim Pos As Integer = (Blk - StartBlock) * BlockSize
            Array.Copy(TempBlockData, 0, TempData, Pos, TempBlockData.Length)
        Next Blk
        BlockData = TempData
        Return True
    End Function
    Public Function ISOWriteTagBuffer(ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteTagBuffer(0, StartBlock, BlocksToWrite, BlockData, BlockSize, WriteOptionFlag, False)
    End Function
    Public Function ISOWriteTagBuffer(ByVal UID As ULong, ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteTagBuffer(UID, StartBlock, BlocksToWrite, BlockData, BlockSize, WriteOptionFlag, True)
    End Function
    Private Function ISOWriteTagBuffer(ByVal UID As ULong, ByVal StartBlock As Byte, ByVal BlocksToWrite As Integer, ByVal BlockData As Byte(), ByVal BlockSize As Byte, ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean

        Dim DataPos As Integer = 0
        Dim SingleBlockData(BlockSize - 1) As Byte
        ' A local copy of BlockData is cut or zero-padded to BlocksToWrite times BlockSize, then
        ' written one block per ISOWriteSingleBlock call.
        ReDim Preserve BlockData(BlocksToWrite * BlockSize - 1)
        ' The Exit For below ends the loop once DataPos reaches BlocksToWrite times BlockSize,
        ' e.g. 3 blocks of 4 bytes stop after the third write at DataPos 12.
        For Blk As Integer = StartBlock To StartBlock + BlocksToWrite
            Array.Copy(BlockData, DataPos, SingleBlockData, 0, BlockSize)
            DataPos += BlockSize
            ' Stops at the first failed write; blocks already written stay written.
            If Not ISOWriteSingleBlock(UID, Blk, SingleBlockData, BlockSize, WriteOptionFlag, WithUID) Then
                Return False
            End If
            If DataPos >= BlocksToWrite * BlockSize Then
                Exit For
            End If
        Next Blk
        Return True
    End Function
#End Region

    Public Function ISOWriteDSFID(ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteDSFID(0, DSFID, WriteOptionFlag, False)
    End Function
    Public Function ISOWriteDSFID(ByVal UID As ULong, ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteDSFID(UID, DSFID, WriteOptionFlag, True)
    End Function
    Private Function ISOWriteDSFID(ByVal UID As ULong, ByVal DSFID As Byte, ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        ' Payload is the optional UID, the DSFID byte, then &H3F when WriteOptionFlag is set.
        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.WriteDSFID)
        Dim oISORsp As ISO15693Response = Nothing

        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.AddressFlag
        End If
        w.Write(DSFID)
        If WriteOptionFlag Then
            w.Write(CByte(&H3F))
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.OptionFlag
        End If
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                bRV = True
            End If
        End If
        Return bRV
    End Function
    Public Function ISOLockDSFID(ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOLockDSFID(0, WriteOptionFlag, False)
    End Function
    Public Function ISOLockDSFID(ByVal UID As ULong, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOLockDSFID(UID, WriteOptionFlag, True)
    End Function

    Private Function ISOLockDSFID(ByVal UID As ULong, ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        ' Payload holds only the optional UID and the &H3F option byte; with neither, an empty
        ' payload is sent.
        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.LockDSFID)
        Dim oISORsp As ISO15693Response = Nothing

        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.AddressFlag
        End If
        If WriteOptionFlag Then
            w.Write(CByte(&H3F))
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.OptionFlag
        End If
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                bRV = True
            End If
        End If
        Return bRV
    End Function
    Public Function ISOWriteAFI(ByVal AFI As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteAFI(0, AFI, WriteOptionFlag, False)
    End Function
    Public Function ISOWriteAFI(ByVal UID As ULong, ByVal AFI As Byte, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOWriteAFI(UID, AFI, WriteOptionFlag, True)
    End Function
    Private Function ISOWriteAFI(ByVal UID As ULong, ByVal AFI As Byte, _
                                  ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        ' Same layout as ISOWriteDSFID, with the AFI byte in place of the DSFID.
        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.WriteAFI)
        Dim oISORsp As ISO15693Response = Nothing

        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.AddressFlag
        End If
        w.Write(AFI)
        If WriteOptionFlag Then
            w.Write(CByte(&H3F))
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.OptionFlag
        End If
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                bRV = True
            End If
        End If
        Return bRV
    End Function
    Public Function ISOLockAFI(ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOLockAFI(0, WriteOptionFlag, False)
    End Function
    Public Function ISOLockAFI(ByVal UID As ULong, ByVal WriteOptionFlag As Boolean) As Boolean
        Return ISOLockAFI(UID, WriteOptionFlag, True)
    End Function
    Private Function ISOLockAFI(ByVal UID As ULong, ByVal WriteOptionFlag As Boolean, ByVal WithUID As Boolean) As Boolean
        Dim bRV As Boolean = False

        ' Same layout as ISOLockDSFID, sending the LockAFI command.
        Dim oISOCmd As New ISO15693Command(RequestFlags.HighDataRate Or RequestFlags.SingleSubC, ISO15693.CommandId.LockAFI)
        Dim oISORsp As ISO15693Response = Nothing

        Dim w As New ByteWriter(True)
        If WithUID Then
            w.Write(UID)
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.AddressFlag
        End If
        If WriteOptionFlag Then
            w.Write(CByte(&H3F))
            oISOCmd.Flags = oISOCmd.Flags Or RequestFlags.OptionFlag
        End If
        oISOCmd.SetData(w.Data)

        If ISOCmdExec(S004ISO15693CommandFlags.WaitReply Or S004ISO15693CommandFlags.WriteRequest, oISOCmd, oISORsp) Then
            If oISORsp.IsError Then
                mError = oISORsp.ErrId
            Else
                bRV = True
            End If
        End If
        Return bRV
    End Function
#End Region

#Region " PROPERTIES "

    ''' <summary>
    ''' Requires the link object, an open link and a successful reader identification; if any is
    ''' missing it gives False.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            If mStxE2 Is Nothing Then Return False
            If Not mStxE2.IsConnected Then Return False
            If Not mConnectionStatus Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Overwritten by every exchange, so it reflects only the most recent call.
    ''' </summary>
    Public ReadOnly Property LastStatusCode() As Byte
        Get
            Return mError
        End Get
    End Property

    ''' <summary>
    ''' Text for the current mError via S004Support.ErrorIdToString.
    ''' </summary>
    Public ReadOnly Property LastStatusMessage() As String
        Get
            Return S004Support.ErrorIdToString(mError)
        End Get
    End Property

    ''' <summary>
    ''' Not gated on IsConnected, unlike ReaderIdentification. It holds Nothing until
    ''' UpdateReaderInfo first succeeds and keeps its last value after Disconnect.
    ''' </summary>
    Public ReadOnly Property FirmWareVersion() As String
        Get
            Return mReaderInfo.FWVersion
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string whenever IsConnected is False.
    ''' </summary>
    Public ReadOnly Property ReaderIdentification() As String
        Get
            If Not IsConnected Then Return ""
            Return mReaderInfo.ReaderType
        End Get
    End Property
#End Region

#Region " COMMON HELPER FUNCTIONS "

    ''' <summary>
    ''' Common send-and-receive step for every reader command. A closed link throws
    ''' InvalidOperationException before the Try, so that exception reaches the caller; any
    ''' exception inside the Try becomes mError 1 and False.
    ''' </summary>
    Private Function TxCmdRxRsp(ByVal Cmd As S004Command, ByRef Rsp As S004Response) As Boolean
        If Not mStxE2.IsConnected Then Throw New InvalidOperationException("Reader is Not Connected")

        Dim bRV As Boolean = False
        Rsp = Nothing
        Try
            DebugPrintS004Payload("Tx", Cmd)
            ' mError gets 2 when the command cannot be sent, and 1 when no response object is
            ' created.
            If mStxE2.TxCommand(Cmd) Then
                Rsp = S004Response.TryCreate(mStxE2.RxResponse(CMD_RESPONSE_TIME_OUT))
                If Rsp IsNot Nothing Then
                    DebugPrintS004Payload("Rx", Rsp)
                    If Not Rsp.IsError Then
                        ' A non-error reply must carry the command's FrameId in its ErrId field. A
                        ' mismatch sets mError 8 and returns False, though Rsp is still handed
                        ' back to the caller.
                        If Rsp.ErrId = Cmd.FrameId Then
                            mError = 0
                            bRV = True
                        Else
                            mError = 8
                        End If
                    Else
                        ' An error reply's id is stored for LastStatusCode.
                        mError = Rsp.ErrId
                    End If
                Else
                    mError = 1
                End If
            Else
                mError = 2
            End If
        Catch ex As Exception
            mError = 1
        End Try

        Return bRV
    End Function

    Private Shared Sub DebugPrintS004Payload(ByVal Label As String, ByVal Frame As StxE2Frame)
    End Sub

    ''' <summary>
    ''' Filled by UpdateReaderInfo and read by FirmWareVersion and ReaderIdentification.
    ''' </summary>
    Private Structure ReaderID
        Public ReaderType As String
        Public FWVersion As String
    End Structure

#End Region

End Class
End Namespace
