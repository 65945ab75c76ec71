' Part of the SQL Server Compact stand-in (see SqlServerCe.vb): runs T-SQL, as the program writes it
' for SQL Server and SQL Server Compact, on SQLite. Typed columns are kept in SQLite's own values by
' triggers made with each CREATE TABLE: '' into an int/float column is 0, 'True'/'False' into bit is
' 1/0, a date written as text (ISO or the culture's form) is stored as "yyyy-MM-dd HH:mm:ss.fff" and
' '' as 1900-01-01. Datetime columns collate as dates, so a literal such as '12/1/2026' compares and
' sorts against them as a date.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Module TSql
    Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly IsoFormats() As String = {"yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd"}
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private mRegistered As Boolean

    Friend Sub Register()
        If mRegistered Then Return
        SqliteFunction.RegisterFunction(GetType(TSqlValue))
        SqliteFunction.RegisterFunction(GetType(GetDate))
        SqliteFunction.RegisterFunction(GetType(DateCollation))
        mRegistered = True
    End Sub

    ''' <summary>A date from ISO text, the current culture's text or the invariant one; '' is 1900-01-01.</summary>
    Friend Function ParseDate(ByVal s As String, ByRef d As Date) As Boolean
        s = s.Trim()
        If s = "" Then d = New Date(1900, 1, 1) : Return True
        Return Date.TryParseExact(s, IsoFormats, Inv, DateTimeStyles.None, d) OrElse
               Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse
               Date.TryParse(s, Inv, DateTimeStyles.None, d)
    End Function

    ''' <summary>A parameter's value as SQLite keeps it in a typed column.</summary>
    Friend Function ToSqlite(ByVal value As Object) As Object
        If value Is Nothing Then Return DBNull.Value
        If TypeOf value Is Date Then Return CDate(value).ToString(DateFormat, Inv)
        If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
        Return value
    End Function

    ''' <summary>The kind of value a declared T-SQL type keeps: int, bit, float, datetime or "".</summary>
    Private Function Kind(ByVal type As String) As String
        Select Case type
            Case "int", "integer", "smallint", "tinyint", "bigint" : Return "int"
            Case "bit" : Return "bit"
            Case "float", "real", "decimal", "numeric", "money", "smallmoney" : Return "float"
            Case "datetime", "smalldatetime", "date", "datetime2" : Return "datetime"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The batch in SQLite's dialect: string literals and comments are set aside first, statements
    ''' are split at ';' and GO, SET/USE/PRINT are dropped, and the rest is rewritten one by one.
    ''' </summary>
    Friend Function Translate(ByVal sql As String) As String
        Dim lits As New List(Of String)
        Dim code As String = Regex.Replace(sql, "'(?:[^']|'')*'|--[^\n]*|/\*.*?\*/|\[[^\]]*\]|""[^""]*""",
            Function(m As Match)
                Select Case m.Value(0)
                    Case "'"c
                        lits.Add(m.Value)
                        Return ChrW(1) & (lits.Count - 1).ToString() & ChrW(1)
                    Case "["c, """"c : Return m.Value
                End Select
                Return " "
            End Function, RegexOptions.Singleline)
        code = Regex.Replace(code, "(?im)^\s*GO\s*$", ";")
        code = Regex.Replace(code, "(?i)\[?\bdbo\]?\.", "")
        code = Regex.Replace(code, "(?i)\bN(?=\x01)", "")
        code = Regex.Replace(code, "(?i)\bISNULL\s*\(", "IFNULL(")

        Dim statements As New List(Of String)
        For Each part As String In code.Split(";"c)
            Dim s As String = part.Trim()
            If s = "" OrElse Regex.IsMatch(s, "(?i)^(SET|USE|PRINT)\b") Then Continue For
            Dim m As Match = Regex.Match(s, "(?i)^BACKUP\s+DATABASE\s+\S+\s+TO\s+DISK\s*=\s*\x01(\d+)\x01")
            If m.Success Then
                ' The copy replaces an older file at that path.
                Dim path As String = lits(CInt(m.Groups(1).Value))
                path = path.Substring(1, path.Length - 2).Replace("''", "'")
                If File.Exists(path) Then File.Delete(path)
                s = "VACUUM INTO " & ChrW(1) & m.Groups(1).Value & ChrW(1)
            End If
            m = Regex.Match(s, "(?i)^SELECT\s+(DISTINCT\s+)?TOP\s*\(?\s*(\d+)\s*\)?")
            If m.Success Then s = "SELECT " & m.Groups(1).Value & s.Substring(m.Length) & " LIMIT " & m.Groups(2).Value
            If Regex.IsMatch(s, "(?i)^CREATE\s+TABLE\b") Then s = CreateTable(s)
            statements.Add(s)
        Next
        Return Regex.Replace(String.Join(";" & vbLf, statements), "\x01(\d+)\x01", Function(m) lits(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>
    ''' CREATE TABLE in SQLite's terms: IDENTITY becomes an autoincrement key (another PRIMARY KEY
    ''' then a UNIQUE), CLUSTERED and ON [PRIMARY] go, datetime columns collate as dates, and the
    ''' triggers that keep typed columns in their kind of value follow.
    ''' </summary>
    Private Function CreateTable(ByVal s As String) As String
        Dim m As Match = Regex.Match(s, "(?is)^CREATE\s+TABLE\s+(\[[^\]]+\]|""[^""]+""|[^\s(]+)\s*\((.*)\)[^)]*$")
        If Not m.Success Then Return s
        Dim table As String = m.Groups(1).Value.Trim("["c, "]"c, """"c)
        Dim body As String = m.Groups(2).Value
        Dim hasIdentity As Boolean = Regex.IsMatch(body, "(?i)\bIDENTITY\b")
        Dim defs As New List(Of String)
        Dim depth As Integer = 0, start As Integer = 0
        For i As Integer = 0 To body.Length - 1
            If body(i) = "("c Then depth += 1
            If body(i) = ")"c Then depth -= 1
            If body(i) = ","c AndAlso depth = 0 Then defs.Add(body.Substring(start, i - start)) : start = i + 1
        Next
        defs.Add(body.Substring(start))

        Dim sets As New List(Of String)
        For k As Integer = 0 To defs.Count - 1
            Dim d As String = Regex.Replace(defs(k), "(?i)\b(NON)?CLUSTERED\b|\bON\s+\[?PRIMARY\]?", "")
            If hasIdentity Then d = Regex.Replace(d, "(?i)\bPRIMARY\s+KEY\b", "UNIQUE")
            d = Regex.Replace(d, "(?i)\bDEFAULT\s+(\w+\s*\(\s*\))", "DEFAULT ($1)")
            Dim c As Match = Regex.Match(d, "^\s*(\[[^\]]+\]|""[^""]+""|\w+)\s+\[?(\w+)\]?(\s*\([^)]*\))?(.*)$", RegexOptions.Singleline)
            If c.Success AndAlso Not Regex.IsMatch(c.Groups(1).Value, "(?i)^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK)$") Then
                Dim name As String = c.Groups(1).Value, type As String = c.Groups(2).Value.ToLowerInvariant()
                Dim size As String = c.Groups(3).Value, rest As String = c.Groups(4).Value
                If Regex.IsMatch(rest, "(?i)\bIDENTITY\b") Then
                    type = "integer" : size = ""
                    rest = Regex.Replace(rest, "(?i)\bIDENTITY\s*(\([^)]*\))?", "PRIMARY KEY AUTOINCREMENT")
                ElseIf Kind(type) <> "" Then
                    sets.Add(name & " = TSQLVAL(" & name & ", '" & Kind(type) & "')")
                    If Kind(type) = "datetime" Then rest = " COLLATE TSQLDATE" & rest
                End If
                d = name & " " & type & size & rest
            End If
            defs(k) = d
        Next
        Dim result As String = "CREATE TABLE [" & table & "] (" & String.Join(",", defs) & ")"
        If sets.Count > 0 Then
            For Each ev As String In {"INSERT", "UPDATE"}
                result &= ";" & vbLf & "CREATE TRIGGER [tsql_" & ev & "_" & table & "] AFTER " & ev & " ON [" & table & "] BEGIN UPDATE [" &
                          table & "] SET " & String.Join(", ", sets) & " WHERE rowid = new.rowid; END"
            Next
        End If
        Return result
    End Function

    ''' <summary>TSQLVAL(value, kind): the value a typed column keeps, as SQL Server converts it.</summary>
    <SqliteFunction(Name:="TSQLVAL", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Private Class TSqlValue
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim s As String = TryCast(args(0), String)
            If s Is Nothing Then Return args(0)
            s = s.Trim()
            Select Case CStr(args(1))
                Case "datetime"
                    Dim d As Date
                    If ParseDate(s, d) Then Return d.ToString(DateFormat, Inv)
                Case "bit"
                    If s = "" OrElse s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return 0
                    If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1
                Case Else
                    If s = "" Then Return 0
            End Select
            Return args(0)
        End Function
    End Class

    <SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Private Class GetDate
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return Now.ToString(DateFormat, Inv)
        End Function
    End Class

    ''' <summary>TSQLDATE: two texts that are both dates compare as dates.</summary>
    <SqliteFunction(Name:="TSQLDATE", FuncType:=FunctionType.Collation)>
    Private Class DateCollation
        Inherits SqliteFunction

        Public Overrides Function Compare(ByVal x As String, ByVal y As String) As Integer
            Dim a, b As Date
            If ParseDate(x, a) AndAlso ParseDate(y, b) Then Return a.CompareTo(b)
            Return String.CompareOrdinal(x, y)
        End Function
    End Class
End Module
