' A stand-in for SQL Server Compact (System.Data.SqlServerCe): the real engine runs on Windows only.
' The database is a SQLite file (Mono.Data.Sqlite) at the connection string's Data Source, and every
' command's T-SQL goes through TSql (TSql.vb), which the SQL Server stand-in executes through too.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Stands in for SQL Server Compact on a SQLite file. SqlCeEngine creates the file, and
''' SqlCeConnection opens it and keeps the SqliteConnection in Inner. When a SqlCeCommand runs, it
''' translates its text and binds its parameters on that inner connection, and SqlCeDataReader
''' returns the rows with their values converted to the matching .NET types. SQLite exceptions
''' raised while opening, executing, reading or moving to the next result set are rethrown as
''' SqlCeException. A command needs its connection opened first, and the shared constructor of
''' SqlCeConnection registers TSql before the type is first used.
''' </summary>
Public Class SqlCeEngine
    Private ReadOnly mConnectionString As String

    Public Sub New(ByVal connectionString As String)
        mConnectionString = connectionString
    End Sub

    ''' <summary>Makes the empty database file (an empty file is an empty SQLite database).</summary>
    Public Sub CreateDatabase()
        Dim dbFile As String = SqlCeConnection.FileOf(mConnectionString)
        If File.Exists(dbFile) Then Throw New SqlCeException("The database file already exists. [ Data Source = " & dbFile & " ]", 0)
        File.Create(dbFile).Dispose()
    End Sub
End Class

Public Class SqlCeConnection
    Inherits DbConnection
    Private mConnectionString As String
    Friend Inner As SqliteConnection

    Shared Sub New()
        TSql.Register()
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
        mConnectionString = connectionString
    End Sub

    Friend Shared Function FileOf(ByVal connectionString As String) As String
        Dim b As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
        Return CStr(b("Data Source"))
    End Function

    Public Overrides Property ConnectionString As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal value As String)
            mConnectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return FileOf(mConnectionString)
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return Inner.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            If Inner Is Nothing Then Return ConnectionState.Closed
            Return Inner.State
        End Get
    End Property

    ''' <summary>Opens the existing file; a missing file is an error, as for SQL Server Compact.</summary>
    Public Overrides Sub Open()
        Dim dbFile As String = DataSource
        If Not File.Exists(dbFile) Then Throw New SqlCeException("The database file cannot be found. [ Data Source = " & dbFile & " ]", 0)
        ' Calling Open on a connection that is already open closes it and opens it again here,
        ' whereas the real SqlCeConnection throws InvalidOperationException.
        Close()
        Try
            Inner = New SqliteConnection("Data Source=" & dbFile)
            Inner.Open()
        Catch ex As SqliteException
            Inner = Nothing
            Throw New SqlCeException(ex)
        End Try
    End Sub

    Public Overrides Sub Close()
        If Inner IsNot Nothing Then Inner.Dispose()
        Inner = Nothing
    End Sub

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Throw New NotSupportedException()
    End Sub

    ''' <summary>
    ''' This stub has no transactions: BeginTransaction always throws NotSupportedException, while
    ''' SQL Server Compact supports transactions on an open connection.
    ''' </summary>
    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Throw New NotSupportedException()
    End Function

    Public Shadows Function CreateCommand() As SqlCeCommand
        Return New SqlCeCommand("", Me)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return CreateCommand()
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Close()
        MyBase.Dispose(disposing)
    End Sub
End Class

Public Class SqlCeCommand
    Inherits DbCommand
    Private ReadOnly mParameters As New SqlCeParameterCollection

    Public Sub New()
    End Sub

    Public Sub New(ByVal commandText As String, Optional ByVal connection As SqlCeConnection = Nothing)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public Overrides Property CommandText As String
    Public Overrides Property CommandTimeout As Integer = 30
    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Public Shadows Property Connection As SqlCeConnection
    Protected Overrides Property DbTransaction As DbTransaction

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return Connection
        End Get
        Set(ByVal value As DbConnection)
            Connection = CType(value, SqlCeConnection)
        End Set
    End Property

    Public Shadows ReadOnly Property Parameters As SqlCeParameterCollection
        Get
            Return mParameters
        End Get
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return mParameters
        End Get
    End Property

    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New SqlCeParameter()
    End Function

    ''' <summary>The SQLite command: the T-SQL translated, the parameters bound with SQLite's values.</summary>
    Private Function InnerCommand() As SqliteCommand
        If Connection Is Nothing OrElse Connection.Inner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
        Dim cmd As SqliteCommand = Connection.Inner.CreateCommand()
        ' CommandType is never read, so the text always runs as a SQL statement; the real
        ' SqlCeCommand also accepts CommandType.TableDirect and then takes CommandText as a table
        ' name.
        cmd.CommandText = TSql.Translate(CommandText)
        cmd.CommandTimeout = CommandTimeout
        For Each p As SqlCeParameter In mParameters
            Dim name As String = If(p.ParameterName.StartsWith("@"), p.ParameterName, "@" & p.ParameterName)
            ' Only each parameter's name and value reach SQLite, after TSql.ToSqlite converts the
            ' value; a DbType or Size set on the parameter is ignored here, unlike the real
            ' provider, which uses them to type the value.
            cmd.Parameters.Add(New SqliteParameter(name, TSql.ToSqlite(p.Value)))
        Next
        Return cmd
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Try
            Using cmd As SqliteCommand = InnerCommand()
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Throw New SqlCeException(ex)
        End Try
    End Function

    Public Shadows Function ExecuteReader(Optional ByVal behavior As CommandBehavior = CommandBehavior.Default) As SqlCeDataReader
        Try
            Return New SqlCeDataReader(InnerCommand().ExecuteReader(behavior))
        Catch ex As SqliteException
            Throw New SqlCeException(ex)
        End Try
    End Function

    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        Return ExecuteReader(behavior)
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Using r As SqlCeDataReader = ExecuteReader()
            If r.Read() Then Return r.GetValue(0)
            Return Nothing
        End Using
    End Function
End Class

Public Class SqlCeParameter
    Inherits DbParameter

    Public Sub New()
    End Sub

    Public Sub New(ByVal parameterName As String, ByVal value As Object)
        Me.ParameterName = parameterName
        Me.Value = value
    End Sub

    Public Overrides Property DbType As DbType
    Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
    Public Overrides Property IsNullable As Boolean
    Public Overrides Property ParameterName As String = ""
    Public Overrides Property Size As Integer
    Public Overrides Property SourceColumn As String = ""
    Public Overrides Property SourceColumnNullMapping As Boolean
    Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
    Public Overrides Property Value As Object

    Public Overrides Sub ResetDbType()
        DbType = DbType.Object
    End Sub
End Class

Public Class SqlCeParameterCollection
    Inherits DbParameterCollection
    Private ReadOnly mList As New List(Of SqlCeParameter)

    Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlCeParameter
        Dim p As New SqlCeParameter(parameterName, value)
        mList.Add(p)
        Return p
    End Function

    Public Overrides Function Add(ByVal value As Object) As Integer
        mList.Add(CType(value, SqlCeParameter))
        Return mList.Count - 1
    End Function

    Public Overrides Sub AddRange(ByVal values As Array)
        For Each v As Object In values
            Add(v)
        Next
    End Sub

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot As Object
        Get
            Return mList
        End Get
    End Property

    Public Overrides Sub Clear()
        mList.Clear()
    End Sub

    Public Overrides Function Contains(ByVal value As Object) As Boolean
        Return mList.Contains(TryCast(value, SqlCeParameter))
    End Function

    Public Overrides Function Contains(ByVal value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
        CType(mList, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return mList.GetEnumerator()
    End Function

    Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
        Return mList(index)
    End Function

    Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
        Return mList(IndexOf(parameterName))
    End Function

    Public Overrides Function IndexOf(ByVal value As Object) As Integer
        Return mList.IndexOf(TryCast(value, SqlCeParameter))
    End Function

    Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
        Return mList.FindIndex(Function(p) String.Equals(p.ParameterName.TrimStart("@"c), parameterName.TrimStart("@"c), StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
        mList.Insert(index, CType(value, SqlCeParameter))
    End Sub

    Public Overrides Sub Remove(ByVal value As Object)
        mList.Remove(CType(value, SqlCeParameter))
    End Sub

    Public Overrides Sub RemoveAt(ByVal index As Integer)
        mList.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(ByVal parameterName As String)
        mList.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
        mList(index) = CType(value, SqlCeParameter)
    End Sub

    Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
        mList(IndexOf(parameterName)) = CType(value, SqlCeParameter)
    End Sub
End Class

''' <summary>
''' Rows with the columns' T-SQL types: GetDataTypeName gives the declared type as written in
''' CREATE TABLE (lower case, e.g. "nvarchar(50)", "datetime", "bit"; an IDENTITY column is "int"),
''' "" for a computed column; GetFieldType and GetValue give the matching .NET type.
''' </summary>
Public Class SqlCeDataReader
    Inherits DbDataReader
    Private ReadOnly mReader As SqliteDataReader

    Friend Sub New(ByVal reader As SqliteDataReader)
        mReader = reader
    End Sub

    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return mReader.Depth
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            Return mReader.FieldCount
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            Return mReader.HasRows
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return mReader.IsClosed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            Return mReader.RecordsAffected
        End Get
    End Property

    Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
        Get
            Return GetValue(ordinal)
        End Get
    End Property

    Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return GetValue(GetOrdinal(name))
        End Get
    End Property

    Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
        Dim name As String = mReader.GetDataTypeName(ordinal).ToLowerInvariant()
        Return If(name = "integer", "int", name)
    End Function

    Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
        If GetDataTypeName(ordinal) = "int" Then Return GetType(Integer)
        Return mReader.GetFieldType(ordinal)
    End Function

    Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
        Dim v As Object = mReader.GetValue(ordinal)
        Dim t As Type = GetFieldType(ordinal)
        If v Is DBNull.Value OrElse v.GetType() Is t Then Return v
        Return Convert.ChangeType(v, t, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetValues(ByVal values() As Object) As Integer
        Dim n As Integer = Math.Min(values.Length, FieldCount)
        For i As Integer = 0 To n - 1
            values(i) = GetValue(i)
        Next
        Return n
    End Function

    Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
        Return mReader.IsDBNull(ordinal)
    End Function

    Public Overrides Function GetName(ByVal ordinal As Integer) As String
        Return mReader.GetName(ordinal)
    End Function

    Public Overrides Function GetOrdinal(ByVal name As String) As Integer
        Return mReader.GetOrdinal(name)
    End Function

    Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
        Return CBool(GetValue(ordinal))
    End Function

    Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
        Return CByte(GetValue(ordinal))
    End Function

    Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return mReader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
        Return CChar(GetValue(ordinal))
    End Function

    Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return mReader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
        Return CDate(GetValue(ordinal))
    End Function

    Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
        Return CDec(GetValue(ordinal))
    End Function

    Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
        Return CDbl(GetValue(ordinal))
    End Function

    Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
        Return CSng(GetValue(ordinal))
    End Function

    Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
        Return mReader.GetGuid(ordinal)
    End Function

    Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
        Return CShort(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
        Return CInt(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
        Return CLng(GetValue(ordinal))
    End Function

    Public Overrides Function GetString(ByVal ordinal As Integer) As String
        Return CStr(GetValue(ordinal))
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return New DbEnumerator(Me)
    End Function

    Public Overrides Function GetSchemaTable() As DataTable
        Return mReader.GetSchemaTable()
    End Function

    Public Overrides Function Read() As Boolean
        Try
            Return mReader.Read()
        Catch ex As SqliteException
            Throw New SqlCeException(ex)
        End Try
    End Function

    Public Overrides Function NextResult() As Boolean
        Try
            Return mReader.NextResult()
        Catch ex As SqliteException
            Throw New SqlCeException(ex)
        End Try
    End Function

    Public Overrides Sub Close()
        mReader.Close()
    End Sub
End Class

Public Class SqlCeDataAdapter
    Inherits DbDataAdapter

    Public Sub New()
    End Sub

    Public Sub New(ByVal selectCommand As SqlCeCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(ByVal selectCommandText As String, ByVal connection As SqlCeConnection)
        Me.New(New SqlCeCommand(selectCommandText, connection))
    End Sub
End Class

''' <summary>Every failure of the engine: the message, and the SQLite result code as NativeError.</summary>
Public Class SqlCeException
    Inherits DbException
    Public ReadOnly Property Errors As New List(Of SqlCeError)
    Public ReadOnly Property NativeError As Integer

    Public Sub New(ByVal message As String, ByVal nativeError As Integer, Optional ByVal innerException As Exception = Nothing)
        MyBase.New(message, innerException)
        Me.NativeError = nativeError
        Errors.Add(New SqlCeError(message, HResult, nativeError))
    End Sub

    Friend Sub New(ByVal ex As SqliteException)
        Me.New(Text.RegularExpressions.Regex.Replace(ex.Message, "^SQLite error\s*", ""), CInt(ex.ErrorCode), ex)
    End Sub
End Class

Public Class SqlCeError
    Public ReadOnly Property Message As String
    Public ReadOnly Property HResult As Integer
    Public ReadOnly Property NativeError As Integer

    Friend Sub New(ByVal message As String, ByVal hResult As Integer, ByVal nativeError As Integer)
        Me.Message = message
        Me.HResult = hResult
        Me.NativeError = nativeError
    End Sub
End Class
