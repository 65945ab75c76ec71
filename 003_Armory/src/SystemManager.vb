' Connects an asset and employee tracking system to one of two kinds of RFID reader, L400 and
' S002, and to its database. Setting a controller property hooks that controller's events, and
' each tag it reports is raised again as TagRead, or as TagData when user memory came with it. The
' read and write methods choose their reader calls from Reader_Type and their first block from the
' tag ID's prefix. The save methods send records to DBMgr, which the constructor builds from
' settings. Reader_Type and the matching controller property must be set before any tag is read or
' written.
Imports RenleTro.RFID.TagSys
Imports RenleTro.RFID.TagSys.L400
Imports RenleTro
Imports RenleTro.Utility
Imports RenleTro.Logger
Imports NapexCommon
Imports NapexCommon.Utilities
Imports RenleTro.RFID.TagSys.S002

Public Class SystemManager

    ''' <summary>
    ''' Starts auto-scanning on the controller that Reader_Type selects; any value other than L400
    ''' goes to the S002 controller. The flag is written only when it differs, so repeated calls
    ''' change nothing.
    ''' </summary>
    Public Sub EnableRFIDReader()
        If Reader_Type = ReaderType.L400 Then
            If mL400Ctrl.AutoScanning = False Then mL400Ctrl.AutoScanning = True
        Else
            If mS002Ctrl.AutoScanning = False Then mS002Ctrl.AutoScanning = True
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of EnableRFIDReader; WriteTagData calls it before an L400 write.
    ''' </summary>
    Public Sub DisableRFIDReader()
        If Reader_Type = ReaderType.L400 Then
            If mL400Ctrl.AutoScanning Then mL400Ctrl.AutoScanning = False
        Else
            If mS002Ctrl.AutoScanning Then mS002Ctrl.AutoScanning = False
        End If
    End Sub
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)

    End Sub
    Public Sub ms002Ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)

    End Sub
    ''' <summary>
    ''' Each tag's TagData goes through GetInReverse, and its first eight bytes are read as a UInt64
    ''' ID. An exception shows a message box and skips the rest of the list.
    ''' </summary>
    Public Sub mL400Ctrl_RFIDTagsRead(ByVal sender As L400Controller, ByVal TagList As System.Collections.Generic.List(Of L400TagReport))
        Try
            For Each tr As L400TagReport In TagList
                If tr.TagUserMemory Is Nothing Then
                    ProcessTagRead(BitConverter.ToUInt64(tr.TagData.GetInReverse, 0))
                Else
                    ProcessTagData(BitConverter.ToUInt64(tr.TagData.GetInReverse, 0), tr.TagUserMemory)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Stores the outcome of an L400 write as 1 for success or 2 for failure; the field holds 0
    ''' until the first result arrives.
    ''' </summary>
    Public Sub mL400Ctrl_TryTagWriteFinished(ByVal sender As L400Controller, ByVal Result As Boolean)
        If Result = True Then
            mL400WriteCompleted = 1
        Else
            mL400WriteCompleted = 2
        End If
    End Sub
    Public Enum ReaderType
        L400
        S002

    End Enum
    ''' <summary>
    ''' TagData subscribers get the user memory bytes with the ID; TagRead subscribers get the ID
    ''' alone.
    ''' </summary>
    Public Delegate Sub TagReadDataDelegate(ByVal TID As ULong, ByVal UserMem As Byte())
    Public Delegate Sub TagReadDelegate(ByVal TID As ULong)
    Public Event TagRead As TagReadDelegate
    Public Event TagData As TagReadDataDelegate
    ''' <summary>
    ''' WORKING_DISCONNECTED selects a local SQL CE file over the server connection string, but only
    ''' when that string setting is not empty. Any failure, including the asset type load, is logged
    ''' as FATAL and not rethrown, so the object is still created.
    ''' </summary>
    Public Sub New()
        Try
            If My.Settings.SQLConnectionString <> "" Then

                If WORKING_DISCONNECTED Then
                    DBMgr = New DBManager("Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
                Else
                    DBMgr = New DBManager(My.Settings.SQLConnectionString, False)
                End If
            End If
            AssetTypes = DBMgr.GetAllAssetTypes
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.FATAL, "Couldn't create new system manager.  DBMGR:  {0}", ex.Message)
        End Try
    End Sub
    Private mL400Ctrl As L400Controller = Nothing
    ''' <summary>
    ''' The setter moves the StatusChange and RFIDTagsRead handlers from the old controller to the
    ''' new one, so events are not received twice. It also caches the controller's L400Comm, which
    ''' ReadTagData uses.
    ''' </summary>
    Public Property L400Ctrl() As L400Controller
        Get
            Return mL400Ctrl
        End Get
        Set(ByVal value As L400Controller)
            If Not mL400Ctrl Is Nothing Then
                RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                RemoveHandler mL400Ctrl.RFIDTagsRead, AddressOf mL400Ctrl_RFIDTagsRead
            End If
            mL400Ctrl = value
            If Not mL400Ctrl Is Nothing Then
                AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                AddHandler mL400Ctrl.RFIDTagsRead, AddressOf mL400Ctrl_RFIDTagsRead
                AddHandler mL400Ctrl.TryTagWriteFinished, AddressOf mL400Ctrl_TryTagWriteFinished
            End If
            mL400Comm = mL400Ctrl.L400Comm
        End Set
    End Property



    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Handlers are moved from the old controller to the new one as in L400Ctrl, and S002Comm is
    ''' cached for the read and write methods.
    ''' </summary>
    Public Property S002Ctrl() As S002Controller
        Get
            Return mS002Ctrl
        End Get
        Set(ByVal value As S002Controller)
            If Not mS002Ctrl Is Nothing Then
                RemoveHandler mS002Ctrl.StatusChange, AddressOf ms002Ctrl_StatusChange
                RemoveHandler mS002Ctrl.RFIDTagsRead, AddressOf mS002ctrl_RFIDTagsRead
            End If
            mS002Ctrl = value
            mS002Comm = mS002Ctrl.S002Comm
            If Not mS002Ctrl Is Nothing Then
                AddHandler mS002Ctrl.StatusChange, AddressOf ms002Ctrl_StatusChange
                AddHandler mS002Ctrl.RFIDTagsRead, AddressOf mS002ctrl_RFIDTagsRead
            End If
        End Set

    End Property
    ''' <summary>
    ''' S002 reports already carry the TID as a ULong, so unlike the L400 handler no byte conversion
    ''' is needed.
    ''' </summary>
    Public Sub mS002ctrl_RFIDTagsRead(ByVal Sender As S002Controller, ByVal TagReport As System.Collections.Generic.List(Of S002Controller.ISOTagReport))
        For Each t As S002Controller.ISOTagReport In TagReport
            If t.UserMemory Is Nothing Then
                ProcessTagRead(t.TID)
            Else
                ProcessTagData(t.TID, t.UserMemory)
            End If
        Next
    End Sub

    Private Sub ProcessTagRead(ByVal TID As ULong)
        RaiseEvent TagRead(TID)
    End Sub

    Private Sub ProcessTagData(ByVal TID As ULong, ByVal UserMem As Byte())
        RaiseEvent TagData(TID, UserMem)
    End Sub
    ''' <summary>
    ''' Reads 16 blocks from the tag given by its ID and builds an AssetRecord from the decoded
    ''' text. Returns Nothing when the read fails or throws; exceptions are logged, not rethrown.
    ''' </summary>
    Public Function ReadAssetTag(ByVal TagID As ULong) As AssetRecord

        Dim TagValue As String = ""
        Dim uarray(64) As Byte
        Dim UTF_Conv As New System.Text.UTF8Encoding
        Dim mAsset As AssetRecord = Nothing

        Dim tagCode As String
        tagCode = TagID.ToString("X16")

        Try
            Dim block As Integer
            ' For example, an ID of &HE005000012345678 formats as "E005000012345678", so reading
            ' starts at block 3; any other prefix starts at block 0.
            If tagCode.StartsWith("E005") Then
                block = 3
            Else
                block = 0
            End If

            Select Case Reader_Type
                Case ReaderType.S002
                    If mS002Comm.ISOReadTagBuffer(TagID, block, 16, uarray, 4) Then
                        ' The whole 65-byte buffer is decoded, so bytes the read did not fill
                        ' become NUL characters in TagValue.
                        TagValue = UTF_Conv.GetString(uarray)

                        mAsset = New AssetRecord(TagValue, TagID.ToString("X16"))
                    End If
                Case ReaderType.L400
                    If L400Ctrl.L400Comm.ISO15693ReadMultipleBlocks(block, 16, uarray, BitConverter.GetBytes(TagID).GetInReverse) Then
                        TagValue = UTF_Conv.GetString(uarray)

                        mAsset = New AssetRecord(TagValue)
                    End If
            End Select
            Return mAsset
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error in SystemManeger.REadAssetTag:  {0}", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads 28 blocks from the badge with no prefix-based start block and builds an EmployeeRecord
    ''' from the text. Returns Nothing on a failed read or a logged exception.
    ''' </summary>
    Public Function ReadEmployeeBadge(ByVal TagID As ULong) As EmployeeRecord

        Dim TagValue As String = ""
        Dim uarray(64) As Byte
        Dim UTF_Conv As New System.Text.UTF8Encoding
        Dim mEmp As EmployeeRecord = Nothing

        Dim tmpTag As ULong = 0
        Dim tmpUser As Byte() = Nothing



        Try
            Select Case Reader_Type
                Case ReaderType.S002
                    If mS002Comm.ISOReadTagBuffer(TagID, Nothing, 28, uarray, 4) Then
                        TagValue = UTF_Conv.GetString(uarray)

                        mEmp = New EmployeeRecord(TagValue)
                    End If
                Case ReaderType.L400
                    If L400Ctrl.L400Comm.ISO15693ReadMultipleBlocks(Nothing, 28, uarray, BitConverter.GetBytes(TagID).GetInReverse) Then
                        TagValue = UTF_Conv.GetString(uarray)

                        mEmp = New EmployeeRecord(TagValue)
                    End If
            End Select
            Return mEmp
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error in SystemManeger.ReadEmployeeBadge:  {0}", ex.Message)
        End Try
    End Function

    Private mL400WriteCompleted As Integer = Nothing
    Private mS002Comm As S002Comm = Nothing
    Private mL400Comm As L400Comm = Nothing


    ''' <summary>
    ''' Reads 28 blocks of text from the tag, starting at block 3 for E005 IDs and block 0
    ''' otherwise. Errors are logged and rethrown as a new exception that carries only the message.
    ''' </summary>
    Public Function ReadTagData(ByVal TagID As ULong) As String
        Dim TagValue As String = ""
        Dim uarray(96) As Byte

        Dim UTF_Conv As New System.Text.UTF8Encoding

        Dim block As Byte
        Try

            Dim tagCode As String
            tagCode = TagID.ToString("X16")
            If tagCode.StartsWith("E005") Then
                block = 3
            Else
                block = 0
            End If
            Select Case Reader_Type
                Case ReaderType.S002
                    If mS002Comm.ISOReadTagBuffer(TagID, block, 28, uarray, 4) Then
                        TagValue = UTF_Conv.GetString(uarray)
                        Return TagValue
                    Else
                        Return ""
                    End If
                Case ReaderType.L400
                    Dim RFisOn As Boolean = False
                    ' RFIsOn fills RFisOn by reference; the field is turned on only if it reports
                    ' off.
                    mL400Comm.RFIsOn(RFisOn)
                    If RFisOn = False Then
                        mL400Comm.TurnRFOn()
                    End If
                    ' The L400 read happens only after the reader says it is reading and ReadStop
                    ' succeeds; if it is not reading, an empty string comes back.
                    If mL400Comm.ReadIsReading(True) Then
                        If mL400Comm.ReadStop Then
                            If mL400Comm.ISO15693ReadMultipleBlocks(block, 28, uarray, Nothing) Then
                                TagValue = UTF_Conv.GetString(uarray)
                                Return TagValue
                            End If
                        End If
                    Else
                        Return ""
                    End If
                    mL400Comm.TurnRFOff()
            End Select
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Error in ReadTagData:  ", getFullErrorMessage(ex))
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Encodes TagData as UTF-8 and writes it through the reader that Reader_Type selects. It
    ''' returns True only when the write reports success. A Nothing input or any exception is
    ''' logged, and the function then returns False.
    ''' </summary>
    Public Function WriteTagData(ByVal TagData As String, ByVal BlockSize As Byte, ByVal TagID As ULong, ByVal WriteOptionFlag As Boolean) As Boolean
        Dim result As Boolean = False
        Dim WriteArray() As Byte

        Dim UTF_Conv As New System.Text.UTF8Encoding
        Dim blocknumimg As Integer
        Dim bTID As Byte() = BitConverter.GetBytes(TagID)
        Dim tagCode As String = TagID.ToString("X16")

        Try
            ' The caller's WriteOptionFlag is ignored; only IDs starting with E007 set it.
            If tagCode.StartsWith("E007") Then
                WriteOptionFlag = True
            Else
                WriteOptionFlag = False
            End If

            If Not TagData Is Nothing Then
                WriteArray = UTF_Conv.GetBytes(TagData)
                ' For example, 10 bytes with BlockSize 4 gives 10 / 4 = 2.5. CInt rounds that to 2
                ' (half to even), so the result is 3 blocks.
                blocknumimg = CInt(WriteArray.Length / BlockSize) + 1
                Select Case Reader_Type
                    Case ReaderType.S002

                        If WriteTagBuffer(TagID, WriteArray, BlockSize, WriteOptionFlag) Then
                            Return True
                        End If

                    Case ReaderType.L400
                        DisableRFIDReader()
                        If WriteOptionFlag Then
                            mL400Ctrl.SetWriteOptionFlag(WriteOptionFlag, 1)
                        Else
                            mL400Ctrl.SetWriteOptionFlag(WriteOptionFlag, 0)
                        End If
                        ' A controller that is not running is shut down and started again before
                        ' the write.
                        If L400Ctrl.IsRunning = False Then
                            L400Ctrl.ShutdownWithWait(-1)
                            L400Ctrl.Start()
                        End If
                        Dim ReadRFIsOn As Boolean = False
                        ReadRFIsOn = L400Ctrl.L400Comm.RFIsOn(ReadRFIsOn)

                        If ReadRFIsOn = False Then
                            ReadRFIsOn = L400Ctrl.L400Comm.TurnRFOff
                        End If
                        If ReadRFIsOn Then
                            If L400Ctrl.L400Comm.ReadIsReading(True) = True Then
                                L400Ctrl.L400Comm.ReadStop()
                            End If

                            ' The L400 write always starts at block 0, whatever the tag prefix,
                            ' and addresses the tag by its ID bytes.
                            result = L400Ctrl.WriteTagBuff(0, blocknumimg, WriteArray, bTID)
                            Return result
                        End If


                End Select
            Else
                ' Thrown into this method's own Catch, so callers see a logged error and a False
                ' result rather than an exception.
                Throw New Exception("Nothing to write")
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error writing tag data:  {0}", ex.Message)
        Finally
            ' The RF field is switched off after every call whenever an L400 controller and its
            ' comm exist, even when the S002 reader did the write.
            If Not L400Ctrl Is Nothing Then
                If Not L400Ctrl.L400Comm Is Nothing Then
                    L400Ctrl.L400Comm.TurnRFOff()
                End If
            End If
        End Try
    End Function
    ''' <summary>
    ''' Writes bArray to an S002 tag, either as one multi-block write (E007 IDs) or block by block.
    ''' Blocks start at 3 for E005 IDs and at 0 otherwise. An exception is logged and the function
    ''' returns False.
    ''' </summary>
    Private Function WriteTagBuffer(ByVal TagID As ULong, ByVal bArray() As Byte, ByVal BlockSize As Integer, ByVal WriteOptionFlag As Boolean) As Boolean
        Dim block(BlockSize - 1) As Byte
        Dim ArrayPointer As Integer = 0
        Dim success1 As Boolean = False
        Dim UTF_Conv As New System.Text.UTF8Encoding
        Dim Block_position As Integer
        Dim res As String = ""
        Dim tagCode As String = TagID.ToString("X16")

        Try
            Dim block_Start As Integer

            If tagCode.StartsWith("E005") Then
                block_Start = 3
            Else
                block_Start = 0
            End If

            If tagCode.StartsWith("E007") Then
                WriteOptionFlag = True
            Else
                WriteOptionFlag = False
            End If


            Block_position = block_Start


            If WriteOptionFlag = True Then
                Dim opCode As Byte = &H3F
                ' For example, 10 bytes gives CInt(2.5) = 2, plus 1, so 3 four-byte blocks are
                ' written from block 0.
                Dim numOfBlocks As Integer = CInt(bArray.Length / 4) + 1

                If mS002Comm.ISOSetAlikeWritingRequestTimings(opCode, 0) Then
                    If mS002Comm.ISOWriteTagBuffer(0, numOfBlocks, bArray, 4, True) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                ' For example, 10 bytes with BlockSize 4 gives CInt(11 / 4) = 3, so four blocks
                ' are written. The last block holds 2 data bytes and 2 zero bytes, since positions
                ' past the array end are zero-filled.
                For kk As Integer = 0 To CInt((bArray.Length + 1) / BlockSize)
                    For m4 As Integer = 0 To BlockSize - 1
                        If ArrayPointer >= bArray.Length Then
                            block(m4) = 0
                        Else
                            block(m4) = bArray(ArrayPointer)
                        End If
                        ArrayPointer = ArrayPointer + 1
                    Next

                    success1 = False
                    ' Each block gets up to six attempts; if all fail, the whole write returns
                    ' False and later blocks are not written.
                    For n As Integer = 0 To 5
                        If mS002Comm.ISOWriteSingleBlock(TagID, Block_position, block, BlockSize, WriteOptionFlag) Then
                            success1 = True
                            res = res & UTF_Conv.GetString(block)
                            Exit For
                        End If
                    Next

                    If success1 = False Then
                        Return False
                    End If

                    Block_position = Block_position + 1
                Next
            End If
            Return True
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Error in WriteTagBuffer", getFullErrorMessage(ex))
            Application.DoEvents()
        End Try


    End Function
    ''' <summary>
    ''' With an S002 reader, returns the inventoried ID only when exactly one tag answers; otherwise
    ''' it returns 0. With an L400 reader it only starts auto-scanning and returns 0, and IDs then
    ''' arrive through TagRead or TagData.
    ''' </summary>
    Public Function GetTagID() As ULong
        Dim res As ULong
        Dim tmps As System.Collections.Generic.List(Of System.UInt64) = Nothing
        Select Case Reader_Type
            Case ReaderType.S002

                If S002Ctrl.S002Comm.ISOInventory(tmps) Then
                    If tmps.Count = 1 Then
                        Return tmps(0)
                    End If
                End If

            Case ReaderType.L400
                L400Ctrl.AutoScanning = True
        End Select
        Return res
    End Function

    Public Function SaveEmployee(ByVal EmpRec As EmployeeRecord, ByRef MessageBack As String) As Boolean
        Try
            ' A saved employee, or a new one whose tag is in use, is updated by its _ID, so a new
            ' one with a used tag is refused. MessageBack reads "Tag In Use" even when the update succeeds.
            If EmpRec.DB_ID > 0 OrElse DBMgr.EmployeeExists(EmpRec.TagID) Then
                MessageBack = "Tag In Use"
                If Not DBMgr.UpdateEmployee(EmpRec) Then
                    Return False
                End If
                Return True
            Else
                If Not DBMgr.InsertEmployee(EmpRec) Then
                    Return False
                End If
                Return True
            End If

        Catch ex As Exception
            ' Wraps the error with the current method's name taken from a new StackFrame, keeping
            ' the original as the inner exception.
            Throw New Exception("Error in " & New System.Diagnostics.StackFrame().GetMethod().Name & "().", ex)
        End Try
    End Function
    ''' <summary>
    ''' Updates the record when it already has an AssetID or its tag is on file, and inserts it
    ''' otherwise. Only the insert path can fill MessageBack. A False database result returns False;
    ''' exceptions are logged and rethrown wrapped.
    ''' </summary>
    Public Function SaveAsset(ByVal AssRec As AssetRecord, ByRef MessageBack As String) As Boolean
        Try

            If AssRec.AssetID > 0 OrElse DBMgr.AssetExists(AssRec.TagID) Then
                If DBMgr.UpdateAsset(AssRec) Then
                    Return True
                End If
            Else
                If DBMgr.InsertAssRec(AssRec, MessageBack) Then
                    Return True
                End If
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Error in SaveAsset", getFullErrorMessage(ex))
            Throw New Exception("Error in " & New System.Diagnostics.StackFrame().GetMethod().Name & "().", ex)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Builds a 22-character ID from the current time to the millisecond (17 digits) followed by a
    ''' five-digit random number, which DecodeInventoryID splits apart again.
    ''' </summary>
    Public Function EncodeInventoryID() As String
        Dim encoded As String = ""

        Dim r As New System.Random
        Dim rand As Integer
        ' Random.Next excludes its upper bound, so the suffix runs from 10000 to 99998 and always
        ' has five digits.
        rand = r.Next(10000, 99999)
        encoded = Format(Now, "yyyyMMddHHmmssfff") & rand.ToString
        Return encoded
    End Function
    Public Function DecodeInventoryID(ByVal InventoryID As String, ByRef INVNumber As Integer) As Date


        ' Everything after the 17 timestamp digits is the random suffix.
        INVNumber = CInt(InventoryID.Substring(17))
        ' For example, "2023061514302512345678" becomes "06/15/2023 14:30:25". The milliseconds at
        ' positions 14 to 16 are dropped, and the month-first string is converted with CType.
        Dim dateString As String = InventoryID.Substring(4, 2) & "/" & InventoryID.Substring(6, 2) & "/" & InventoryID.Substring(0, 4) &
            " " & InventoryID.Substring(8, 2) & ":" & InventoryID.Substring(10, 2) & ":" & InventoryID.Substring(12, 2)
        Dim invDate As DateTime = CType(dateString, DateTime)
        Return invDate
    End Function
    ''' <summary>
    ''' Filled by the constructor from DBMgr.GetAllAssetTypes.
    ''' </summary>
    Public AssetTypes As List(Of String)
    Public CurrentAsset As AssetRecord
    Public CurrentEmployee As EmployeeRecord
    Public DBMgr As DBManager
    ''' <summary>
    ''' Chooses which controller every read, write and scan method drives; it must match the
    ''' controller property that has been set.
    ''' </summary>
    Public Reader_Type As ReaderType
    Public L400Antennas As Integer


End Class
