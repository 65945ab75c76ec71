' A stand-in for Microsoft SQL Server, which cannot run here. It is a small TDS 7.4 server on 127.0.0.1 that
' answers the managed SqlClient: prelogin (encryption not supported), SQL logins, SQL batches, sp_executesql
' RPC calls, result sets, row counts and errors. Each database is a SQLite file <data folder>/<name>.db; the
' statements run through the SQL Server Compact stand-in's T-SQL-on-SQLite engine. A login naming a database
' that does not exist creates it from the schema script, when one was given.
' Usage: mono SqlServer.exe <port> <data folder> [schema script]
Public Class TdsServer
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS
    Private mListener As TcpListener
    Private mFolder, mScript As String
    Private mPort As Integer

    Public Shared Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: SqlServer.exe <port> <data folder> [schema script]")
            Environment.Exit(2)
        End If
        Dim srv = Start(CInt(args(0)), args(1), If(args.Length > 2, args(2), Nothing))
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:{0}, databases in {1}", srv.Port, Path.GetFullPath(args(1)))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening (port 0 takes a free port) and serves each client on its own thread.</summary>
    Public Shared Function Start(ByVal port As Integer, ByVal dataFolder As String, Optional ByVal schemaScript As String = Nothing) As TdsServer
        Directory.CreateDirectory(dataFolder)
        Dim srv As New TdsServer With {.mFolder = dataFolder, .mScript = schemaScript}
        ' Only the loopback address is listened on, so no other machine can reach this stub,
        ' unlike a SQL Server set up for TCP, which listens on the host's network addresses.
        srv.mListener = New TcpListener(IPAddress.Loopback, port)
        srv.mListener.Start()
        srv.mPort = CType(srv.mListener.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(AddressOf srv.AcceptLoop) With {.IsBackground = True}
        t.Start()
        Return srv
    End Function

    Public ReadOnly Property Port As Integer
        Get
            Return mPort
        End Get
    End Property

    Public Sub [Stop]()
        mListener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            Do
                Dim client = mListener.AcceptTcpClient()
                Dim t As New Thread(AddressOf New Session With {.Server = Me}.Run) With {.IsBackground = True}
                t.Start(client)
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>The database file for a name (case-insensitive), or Nothing.</summary>
    Private Function FindDb(ByVal name As String) As String
        Return Directory.GetFiles(mFolder, "*.db").FirstOrDefault(Function(f) String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function OpenDb(ByVal file As String) As SqlCeConnection
        Dim conn As New SqlCeConnection("Data Source=" & file & ";")
        conn.Open()
        Return conn
    End Function

    ''' <summary>Creates a missing database from the schema script, run as one batch by the engine.</summary>
    Private Function CreateDb(ByVal name As String) As String
        SyncLock Me
            Dim file = FindDb(name)
            If file IsNot Nothing OrElse mScript Is Nothing Then Return file
            file = Path.Combine(mFolder, name & ".db")
            Try
                Call New SqlCeEngine("Data Source=" & file & ";").CreateDatabase()
                Using conn = OpenDb(file), cmd = conn.CreateCommand()
                    cmd.CommandText = System.IO.File.ReadAllText(mScript)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Console.Error.WriteLine("Creating database {0} from {1} failed: {2}", name, mScript, ex.Message)
                System.IO.File.Delete(file)
                Throw
            End Try
            Console.WriteLine("Created database {0} from {1}", name, mScript)
            Return file
        End SyncLock
    End Function

    ''' <summary>Statements of a batch: split at GO lines and at semicolons outside quotes and comments.</summary>
    Private Shared Function SplitStatements(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        ' GO is split out here by the server. SQL Server itself does not know GO, which only
        ' client tools such as sqlcmd treat as a batch separator, and a batch sent to it with a GO
        ' line fails with a syntax error.
        For Each chunk In Regex.Split(sql, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim start = 0
            For Each m As Match In Regex.Matches(chunk & ";", "'(?:[^']|'')*'|""(?:[^""]|"""")*""|\[[^\]]*\]|--[^\n]*|/\*[\s\S]*?\*/|;")
                If m.Value = ";" Then
                    Dim stmt = Regex.Replace(chunk.Substring(start, Math.Min(m.Index, chunk.Length) - start), "^(\s+|--[^\n]*|/\*[\s\S]*?\*/)+", "").Trim()
                    If stmt <> "" Then result.Add(stmt)
                    start = Math.Min(m.Index + 1, chunk.Length)
                End If
            Next
        Next
        Return result
    End Function

    Private Shared Function Cat(ByVal ParamArray parts As Byte()()) As Byte()
        Return parts.SelectMany(Function(p) p).ToArray()
    End Function

    Private Shared Function BVar(ByVal s As String) As Byte()
        Return Cat({CByte(s.Length)}, Encoding.Unicode.GetBytes(s))
    End Function

    ''' <summary>One client connection: reads TDS messages and writes the token stream answers.</summary>
    Private Class Session
        Public Server As TdsServer
        Private mStream As NetworkStream
        Private mPacketSize As Integer = 4096
        Private mDb As SqlCeConnection
        Private mParams As Dictionary(Of String, Object)
        Private mDbName As String
        Private ReadOnly mBuf As New MemoryStream
        Private ReadOnly W As New BinaryWriter(mBuf, Encoding.Unicode)

        Public Sub Run(ByVal client As Object)
            Try
                Using tcp = CType(client, TcpClient)
                    mStream = tcp.GetStream()
                    Do
                        Dim type As Integer
                        Dim data = ReadMessage(type)
                        If data Is Nothing Then Exit Do
                        Select Case type
                            Case &H12 : PreLogin()
                            Case &H10 : Login(data)
                            Case &H1 : RunSql(Encoding.Unicode.GetString(data, SkipHeaders(data), data.Length - SkipHeaders(data)), False)
                            Case &H3 : Rpc(data)
                            ' Each request runs to its end before the next message is read, so an
                            ' attention here only gets its acknowledgement (DONE with the
                            ' attention bit 0x20); SQL Server would also stop a batch that is
                            ' still running.
                            Case &H6 : Done(&HFD, &H20, 0, 0)     ' attention: acknowledge the cancel
                            Case Else
                                Message(&HAA, 50000, 16, "Request type " & type & " is not supported by this server.")
                                Done(&HFD, 2, 0, 0)
                        End Select
                        Flush()
                    Loop
                End Using
            Catch ex As IOException
            Catch ex As Exception
                Console.Error.WriteLine("Connection dropped: {0}", ex.Message)
            Finally
                If mDb IsNot Nothing Then mDb.Dispose()
            End Try
        End Sub

        Private Function ReadMessage(ByRef type As Integer) As Byte()
            Dim ms As New MemoryStream
            Dim hdr(7) As Byte
            Do
                If Not ReadFull(hdr) Then Return Nothing
                type = hdr(0)
                Dim body(hdr(2) * 256 + hdr(3) - 9) As Byte
                If Not ReadFull(body) Then Return Nothing
                ms.Write(body, 0, body.Length)
                If (hdr(1) And 1) <> 0 Then Return ms.ToArray()
            Loop
        End Function

        Private Function ReadFull(ByVal buf As Byte()) As Boolean
            Dim pos = 0
            While pos < buf.Length
                Dim n = mStream.Read(buf, pos, buf.Length - pos)
                If n <= 0 Then Return False
                pos += n
            End While
            Return True
        End Function

        ''' <summary>Sends the collected tokens as response packets (type 4) of the agreed packet size.</summary>
        Private Sub Flush()
            Dim data = mBuf.ToArray()
            mBuf.SetLength(0)
            If data.Length = 0 Then Return
            Dim pos = 0, id = 1
            Do
                Dim n = Math.Min(mPacketSize - 8, data.Length - pos)
                Dim hdr As Byte() = {4, If(pos + n >= data.Length, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0}
                mStream.Write(hdr, 0, 8)
                mStream.Write(data, pos, n)
                pos += n : id += 1
            Loop While pos < data.Length
        End Sub

        Private Sub PreLogin()
            ' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT, MARS (off), then the terminator and data.
            W.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                11, 0, 0, 0, 0, 0, 2, 0, 0})
        End Sub

        ''' <summary>
        ''' The login's user name and password are never read, so any login is accepted; SQL Server
        ''' checks them and refuses a wrong one with error 18456.
        ''' </summary>
        Private Sub Login(ByVal d As Byte())
            Dim str = Function(at As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2)
            Dim requested = str(68)
            mDbName = requested
            ' An empty database name in the login opens the first .db file in name order in this
            ' stub, whereas SQL Server opens the login's default database.
            If mDbName = "" Then mDbName = Directory.GetFiles(Server.mFolder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(f) f).FirstOrDefault()
            Try
                Dim file = If(mDbName Is Nothing, Nothing, Server.CreateDb(mDbName))
                If file Is Nothing Then
                    Message(&HAA, 4060, 11, "Cannot open database """ & requested & """ requested by the login. The login failed.")
                    Done(&HFD, 2, 0, 0)
                    Return
                End If
                mDbName = Path.GetFileNameWithoutExtension(file)
                mDb = OpenDb(file)
            Catch ex As Exception
                Message(&HAA, 4060, 11, "Cannot open database """ & requested & """: " & ex.Message)
                Done(&HFD, 2, 0, 0)
                Return
            End Try
            Token(&HE3, Cat({1}, BVar(mDbName), BVar("master")))
            Token(&HE3, Cat({7, 5}, Collation, {0}))
            Token(&HAD, Cat({1, &H74, 0, 0, 4}, BVar("Microsoft SQL Server"), {11, 0, 0, 0}))
            Dim size = BitConverter.ToInt32(d, 8)
            Token(&HE3, Cat({4}, BVar(size.ToString()), BVar("4096")))
            Done(&HFD, 0, 0, 0)
            Flush()
            mPacketSize = size
        End Sub

        ''' <summary>Offset past ALL_HEADERS, which SQL batches and RPC requests start with.</summary>
        Private Shared Function SkipHeaders(ByVal d As Byte()) As Integer
            Return If(d.Length >= 4, BitConverter.ToInt32(d, 0), 0)
        End Function

        ''' <summary>An RPC request: only sp_executesql (by id 10 or by name) is known.</summary>
        Private Sub Rpc(ByVal d As Byte())
            Dim p = SkipHeaders(d)
            Dim nameLen = BitConverter.ToUInt16(d, p) : p += 2
            Dim proc As String
            If nameLen = &HFFFF Then
                proc = If(BitConverter.ToUInt16(d, p) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(d, p)) : p += 2
            Else
                proc = Encoding.Unicode.GetString(d, p, nameLen * 2) : p += nameLen * 2
            End If
            p += 2  ' option flags
            Dim values As New List(Of Object), named As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Try
                While p < d.Length
                    Dim name = Encoding.Unicode.GetString(d, p + 1, d(p) * 2) : p += 1 + d(p) * 2 + 1
                    Dim v = ReadValue(d, p)
                    values.Add(v)
                    If name <> "" Then named(name) = v
                End While
                ' Only sp_executesql is run. SQL Server runs any stored procedure by name, while
                ' this stub answers every other one with error 2812.
                If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then Throw New Exception("Could not find stored procedure '" & proc & "'.")
            Catch ex As Exception
                Message(&HAA, 2812, 16, ex.Message)
                Done(&HFE, 2, 0, 0)
                Return
            End Try
            mParams = named
            Dim ok = RunSql(CStr(values(0)), True)
            mParams = Nothing
            W.Write(CByte(&H79)) : W.Write(If(ok, 0, -6))   ' RETURNSTATUS
            Done(&HFE, If(ok, 0, 2), 0, 0)
        End Sub

        ''' <summary>Reads one RPC parameter (TYPE_INFO and value) into a .NET value.</summary>
        Private Shared Function ReadValue(ByVal d As Byte(), ByRef p As Integer) As Object
            Dim t = d(p) : p += 1
            Dim n As Integer
            Select Case t
                Case &H1F : Return DBNull.Value
                Case &H30, &H32 : n = 1
                Case &H34 : n = 2
                Case &H38, &H3A, &H3B, &H7A : n = 4
                Case &H3C, &H3D, &H3E, &H7F : n = 8
                Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                    p += 1 : n = d(p) : p += 1
                    If n = 0 Then Return DBNull.Value
                Case &H6A, &H6C
                    Dim scale = d(p + 2) : p += 3 : n = d(p) : p += 1
                    If n = 0 Then Return DBNull.Value
                    Dim mag(15) As Byte
                    Array.Copy(d, p + 1, mag, 0, n - 1)
                    p += n
                    Return New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), d(p - n) = 0, scale)
                Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD, &H63, &H23, &H22
                    Dim isLong = (t = &H63 OrElse t = &H23 OrElse t = &H22)
                    Dim plp = Not isLong AndAlso BitConverter.ToUInt16(d, p) = &HFFFF
                    p += If(isLong, 4, 2) + If(t = &HA5 OrElse t = &HAD OrElse t = &H22, 0, 5)
                    Dim bytes As New MemoryStream
                    If plp Then
                        p += 8
                        If BitConverter.ToInt64(d, p - 8) = -1 Then Return DBNull.Value
                        Do
                            Dim chunk = BitConverter.ToInt32(d, p) : p += 4
                            If chunk = 0 Then Exit Do
                            bytes.Write(d, p, chunk) : p += chunk
                        Loop
                    Else
                        Dim len = If(isLong, BitConverter.ToInt32(d, p), CInt(BitConverter.ToUInt16(d, p))) : p += If(isLong, 4, 2)
                        If len = -1 OrElse (Not isLong AndAlso len = &HFFFF) Then Return DBNull.Value
                        bytes.Write(d, p, len) : p += len
                    End If
                    Select Case t
                        Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(bytes.ToArray())
                        Case &HA7, &HAF, &H23 : Return Encoding.GetEncoding(28591).GetString(bytes.ToArray())
                        Case Else : Return bytes.ToArray()
                    End Select
                Case Else : Throw New NotSupportedException("Parameter type 0x" & t.ToString("X2") & " is not supported by this server.")
            End Select
            p += n
            Dim at = p - n
            Select Case t
                Case &H68, &H32 : Return d(at) <> 0
                Case &H6D, &H3B, &H3E : Return If(n = 4, CDbl(BitConverter.ToSingle(d, at)), BitConverter.ToDouble(d, at))
                Case &H6E, &H3C, &H7A : Return If(n = 4, BitConverter.ToInt32(d, at), BitConverter.ToInt32(d, at) * 4294967296D + BitConverter.ToUInt32(d, at + 4)) / 10000D
                Case &H6F, &H3D, &H3A
                    If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, at)).AddMinutes(BitConverter.ToUInt16(d, at + 2))
                    Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, at + 4) * 10 / 3.0))
                Case &H24 : Return New Guid(d.Skip(at).Take(16).ToArray())
                Case Else
                    Select Case n
                        Case 1 : Return d(at)
                        Case 2 : Return BitConverter.ToInt16(d, at)
                        Case 4 : Return BitConverter.ToInt32(d, at)
                        Case Else : Return BitConverter.ToInt64(d, at)
                    End Select
            End Select
        End Function

        ''' <summary>Runs a batch statement by statement; the first error ends it. Returns False on an error.</summary>
        Private Function RunSql(ByVal sql As String, ByVal inProc As Boolean) As Boolean
            Dim stmts = SplitStatements(sql)
            Dim tok = If(inProc, &HFF, &HFD)
            If stmts.Count = 0 AndAlso Not inProc Then Done(tok, 0, 0, 0)
            For i = 0 To stmts.Count - 1
                Dim more = If(inProc OrElse i < stmts.Count - 1, 1, 0)
                Try
                    Execute(stmts(i), tok, more)
                Catch ex As Exception
                    Message(&HAA, 50000, 16, ex.Message)
                    ' Any error ends the batch and goes out as number 50000 with class 16,
                    ' whatever the engine reported. SQL Server sends its own error number and,
                    ' after most class 16 errors, goes on with the next statement.
                    Done(tok, If(inProc, 3, 2), 0, 0)
                    Return False
                End Try
            Next
            Return True
        End Function

        Private Sub Execute(ByVal stmt As String, ByVal tok As Integer, ByVal more As Integer)
            Select Case Regex.Match(stmt, "^\w+").Value.ToUpperInvariant()
                ' SET and USE are only acknowledged, so USE does not switch the session to another
                ' database file; SQL Server switches and reports it in an ENVCHANGE token.
                Case "SET", "USE"
                    Done(tok, more, 0, 0)
                Case "BACKUP"
                    Backup(stmt)
                    Done(tok, more, 0, 0)
                Case "SELECT", "WITH"
                    Using cmd = NewCommand(stmt)
                        Using r = cmd.ExecuteReader()
                            Dim rows As New List(Of Object())
                            While r.Read()
                                Dim vals(r.FieldCount - 1) As Object
                                r.GetValues(vals)
                                rows.Add(vals)
                            End While
                            If r.FieldCount > 0 Then WriteResult(r, rows)
                            Done(tok, more Or &H10, &HC1, rows.Count)
                        End Using
                    End Using
                Case Else
                    Using cmd = NewCommand(stmt)
                        Dim n = cmd.ExecuteNonQuery()
                        Dim counted = Regex.IsMatch(stmt, "^(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase)
                        Done(tok, more Or If(counted, &H10, 0), If(counted, &HC3, 0), If(counted, n, 0))
                    End Using
            End Select
        End Sub

        ''' <summary>The engine's command for a statement, with the sp_executesql parameters it names.</summary>
        Private Function NewCommand(ByVal stmt As String) As SqlCeCommand
            Dim cmd = mDb.CreateCommand()
            cmd.CommandText = stmt
            If mParams IsNot Nothing Then
                For Each name In Regex.Matches(stmt, "@@?[\w#$@]+").Cast(Of Match)().Select(Function(m) m.Value).Distinct()
                    If mParams.ContainsKey(name) Then cmd.Parameters.AddWithValue(name, mParams(name))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>BACKUP DATABASE name TO DISK = 'path': a copy of the database file at that path.</summary>
        Private Sub Backup(ByVal stmt As String)
            Dim m = Regex.Match(stmt, "^BACKUP\s+DATABASE\s+\[?(\w+)\]?\s+TO\s+DISK\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New Exception("Incorrect syntax near 'BACKUP'.")
            Dim file = Server.FindDb(m.Groups(1).Value)
            If file Is Nothing Then Throw New Exception("Database '" & m.Groups(1).Value & "' does not exist.")
            Dim target = m.Groups(2).Value.Replace("''", "'")
            If Path.DirectorySeparatorChar = "/"c Then target = target.Replace("\", "/")
            ' The backup is a byte copy of the SQLite file, not the backup media format that SQL
            ' Server writes for BACKUP DATABASE, so SQL Server's RESTORE DATABASE cannot read it.
            System.IO.File.Copy(file, target, True)
            Message(&HAB, 3014, 0, "BACKUP DATABASE successfully processed.")
        End Sub

        ''' <summary>COLMETADATA and ROW tokens; each column's type comes from its declared type, else its values.</summary>
        Private Sub WriteResult(ByVal r As IDataReader, ByVal rows As List(Of Object()))
            Dim n = r.FieldCount
            Dim kinds(n - 1) As String, scales(n - 1) As Integer
            W.Write(CByte(&H81)) : W.Write(CUShort(n))
            For i = 0 To n - 1
                Dim col = i
                Dim vals = rows.Select(Function(row) row(col)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
                ' Column types are chosen from the declared type or the values. All char and text
                ' columns, and uniqueidentifier, go out as nvarchar, every date and time type as
                ' datetime, and every column as nullable; SQL Server reports each column's own
                ' type and nullability.
                kinds(i) = Kind(SafeTypeName(r, i), If(vals.Count > 0, vals(0).GetType(), r.GetFieldType(i)), vals)
                W.Write(0) : W.Write(CUShort(9))   ' user type; nullable, read/write
                Select Case kinds(i)
                    Case "bit" : W.Write(New Byte() {&H68, 1})
                    Case "int1" : W.Write(New Byte() {&H26, 1})
                    Case "int2" : W.Write(New Byte() {&H26, 2})
                    Case "int4" : W.Write(New Byte() {&H26, 4})
                    Case "int8" : W.Write(New Byte() {&H26, 8})
                    Case "flt8" : W.Write(New Byte() {&H6D, 8})
                    Case "date" : W.Write(New Byte() {&H6F, 8})
                    Case "dec"
                        Dim m = Regex.Match(SafeTypeName(r, i), "\(\s*\d+\s*,\s*(\d+)")
                        scales(i) = If(m.Success, CInt(m.Groups(1).Value), If(SafeTypeName(r, i).ToLower().Contains("money"), 4, vals.Select(Function(v) (Decimal.GetBits(CDec(v))(3) >> 16) And 255).DefaultIfEmpty(0).Max()))
                        W.Write(New Byte() {&H6A, 17, 38, scales(i)})
                    Case Else
                        Dim max = vals.Select(Function(v) If(kinds(col) = "bin", CType(v, Byte()).Length, Text(v).Length * 2)).DefaultIfEmpty(0).Max()
                        kinds(i) &= If(max > 8000, "plp", "")
                        W.Write(CByte(If(kinds(i).StartsWith("bin"), &HA5, &HE7)))
                        W.Write(CUShort(If(max > 8000, &HFFFF, 8000)))
                        If kinds(i).StartsWith("str") Then W.Write(Collation)
                End Select
                W.Write(BVar(r.GetName(i)))
            Next
            For Each row In rows
                W.Write(CByte(&HD1))
                For i = 0 To n - 1
                    WriteValue(kinds(i), scales(i), row(i))
                Next
            Next
        End Sub

        Private Shared Function SafeTypeName(ByVal r As IDataReader, ByVal i As Integer) As String
            Try
                Return If(r.GetDataTypeName(i), "")
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Private Shared Function Text(ByVal v As Object) As String
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Kind(ByVal decl As String, ByVal t As Type, ByVal vals As List(Of Object)) As String
            Dim b = Regex.Replace(decl.ToLowerInvariant(), "\(.*", "").Trim()
            Select Case True
                Case b = "bit" : Return "bit"
                Case b = "tinyint" : Return "int1"
                Case b = "smallint" : Return "int2"
                Case b = "bigint" : Return "int8"
                Case b.Contains("int") : Return "int4"
                Case b.Contains("date") OrElse b.Contains("time") : Return "date"
                Case b.Contains("float") OrElse b.Contains("double") OrElse b = "real" : Return "flt8"
                Case b.Contains("dec") OrElse b.Contains("numeric") OrElse b.Contains("money") : Return "dec"
                Case b.Contains("binary") OrElse b = "image" OrElse b = "blob" : Return "bin"
                Case b.Contains("char") OrElse b.Contains("text") OrElse b = "uniqueidentifier" : Return "str"
            End Select
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Boolean : Return "bit"
                Case TypeCode.Byte : Return "int1"
                Case TypeCode.Int16 : Return "int2"
                Case TypeCode.Int32 : Return "int4"
                Case TypeCode.Int64 : Return If(vals.All(Function(v) TypeOf v IsNot Long OrElse (CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue)), "int4", "int8")
                Case TypeCode.Single, TypeCode.Double : Return "flt8"
                Case TypeCode.Decimal : Return "dec"
                Case TypeCode.DateTime : Return "date"
            End Select
            Return If(t Is GetType(Byte()), "bin", "str")
        End Function

        Private Sub WriteValue(ByVal k As String, ByVal scale As Integer, ByVal v As Object)
            Dim isNull = v Is Nothing OrElse IsDBNull(v)
            If k.EndsWith("plp") Then
                If isNull Then W.Write(-1L) : Return
                Dim b = If(k.StartsWith("bin"), CType(v, Byte()), Encoding.Unicode.GetBytes(Text(v)))
                W.Write(CLng(b.Length))
                If b.Length > 0 Then W.Write(b.Length) : W.Write(b)
                W.Write(0)
                Return
            End If
            If isNull Then
                If k = "str" OrElse k = "bin" Then W.Write(&HFFFFUS) Else W.Write(CByte(0))
                Return
            End If
            Select Case k
                Case "bit" : W.Write(CByte(1)) : W.Write(CByte(If(CBool(v), 1, 0)))
                Case "int1" : W.Write(CByte(1)) : W.Write(CByte(v))
                Case "int2" : W.Write(CByte(2)) : W.Write(CShort(v))
                Case "int4" : W.Write(CByte(4)) : W.Write(CInt(v))
                Case "int8" : W.Write(CByte(8)) : W.Write(CLng(v))
                Case "flt8" : W.Write(CByte(8)) : W.Write(CDbl(v))
                Case "date"
                    Dim dt = CDate(v)
                    Dim days = CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays)
                    Dim ticks = CLng(Math.Round(dt.TimeOfDay.Ticks * 3 / 100000.0))
                    If ticks >= 25920000 Then days += 1 : ticks -= 25920000
                    W.Write(CByte(8)) : W.Write(days) : W.Write(CUInt(ticks))
                Case "dec"
                    Dim dv = Math.Round(CDec(v), scale)
                    W.Write(CByte(17)) : W.Write(CByte(If(dv < 0, 0, 1)))
                    dv = Decimal.Truncate(Math.Abs(dv) * CDec(Math.Pow(10, scale)))
                    Dim bits = Decimal.GetBits(dv)
                    W.Write(bits(0)) : W.Write(bits(1)) : W.Write(bits(2)) : W.Write(0)
                Case Else
                    Dim b = If(k = "bin", CType(v, Byte()), Encoding.Unicode.GetBytes(Text(v)))
                    W.Write(CUShort(b.Length)) : W.Write(b)
            End Select
        End Sub

        Private Sub Token(ByVal type As Byte, ByVal payload As Byte())
            W.Write(type) : W.Write(CUShort(payload.Length)) : W.Write(payload)
        End Sub

        ''' <summary>ERROR (0xAA) or INFO (0xAB) token.</summary>
        Private Sub Message(ByVal type As Byte, ByVal number As Integer, ByVal cls As Byte, ByVal msg As String)
            Token(type, Cat(BitConverter.GetBytes(number), {1, cls}, BitConverter.GetBytes(CUShort(msg.Length)), Encoding.Unicode.GetBytes(msg),
                            BVar("SqlServerStandIn"), BVar(""), BitConverter.GetBytes(1)))
        End Sub

        ''' <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF): status, current command, row count.</summary>
        Private Sub Done(ByVal tok As Integer, ByVal status As Integer, ByVal curCmd As Integer, ByVal count As Long)
            W.Write(CByte(tok)) : W.Write(CUShort(status)) : W.Write(CUShort(curCmd)) : W.Write(count)
        End Sub
    End Class
End Class
