' Stand-in for NapexCommon.DataAccess, from the maker's common library, which is not available
' here. Written from Armory's calls: one database per instance, SQL Server through SqlClient or
' SQL Server Compact through System.Data.SqlServerCe, a connection opened and closed per call.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Public Class DataAccess

    ''' <summary>
    ''' Every name Armory uses for the two engines it talks to.
    ''' </summary>
    Public Enum enumDBType
        SQLServer = 0
        MSSQLServer = 0
        MSSQL = 0
        SQLCompact = 2
        SQLCE = 2
    End Enum

    Private mDBType As enumDBType
    Private mConnectionString As String

    ''' <summary>
    ''' The callers pass False for the main database and True for the mobile file; what the maker's
    ''' library did with that flag is not known, so it is accepted and not used.
    ''' </summary>
    Public Sub New(ByVal DBType As enumDBType, ByVal ConnectionString As String, Optional ByVal Flag As Boolean = False)
        mDBType = DBType
        mConnectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Opens a connection and makes a command for SQL. Values, if any, become the parameters
    ''' @p0, @p1, ... in order.
    ''' </summary>
    Private Function NewCommand(ByVal SQL As String, ByVal Values() As Object) As IDbCommand
        Dim conn As IDbConnection
        If mDBType = enumDBType.SQLCompact Then
            conn = New SqlCeConnection(mConnectionString)
        Else
            conn = New SqlConnection(mConnectionString)
        End If
        conn.Open()
        Dim cmd As IDbCommand = conn.CreateCommand()
        cmd.CommandText = SQL
        For i As Integer = 0 To Values.Length - 1
            Dim p As IDbDataParameter = cmd.CreateParameter()
            p.ParameterName = "@p" & i
            p.Value = If(Values(i), DBNull.Value)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' The rows of the query as table 0 of a new DataSet, with the column names and types the
    ''' engine reports.
    ''' </summary>
    Public Function ExecuteQuery(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataSet
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add("Table")
        Using cmd As IDbCommand = NewCommand(SQL, Values), conn As IDbConnection = cmd.Connection
            Using reader As IDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    dt.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
                Next
                Dim row(reader.FieldCount - 1) As Object
                While reader.Read()
                    reader.GetValues(row)
                    dt.Rows.Add(row)
                End While
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Returns the number of rows affected.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
        Using cmd As IDbCommand = NewCommand(SQL, Values), conn As IDbConnection = cmd.Connection
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' The first column of the first row, or Nothing when there is no row.
    ''' </summary>
    Public Function ExecuteScalar(ByVal SQL As String, ByVal ParamArray Values() As Object) As Object
        Using cmd As IDbCommand = NewCommand(SQL, Values), conn As IDbConnection = cmd.Connection
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Class
