Imports System.IO
Imports System.Data.SqlServerCe
Imports RenleTro.Data

''' <summary>
''' The SQL Server Compact stand-in as the program reaches it through RenleTro's
''' SqlCeConnectionManager: the file, error paths, and the T-SQL the code writes for SQL Server.
''' </summary>
Public Class SqlCeTests

    ''' <summary>
    ''' The subclass exists only to make commands on the manager's open connection, as the
    ''' parameterized ExecuteNonQuery overload needs.
    ''' </summary>
    Private Class CeManager
        Inherits SqlCeConnectionManager

        Public Function NewCommand() As SqlCeCommand
            Return mSqlConnection.CreateCommand()
        End Function
    End Class

    ''' <summary>
    ''' Each call creates a new .sdf file, so the tests never share data.
    ''' </summary>
    Private Shared Function NewDatabase() As String
        Dim cs As String = "Data Source=" & Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sdf") & ";"
        Call New SqlCeEngine(cs).CreateDatabase()
        Return cs
    End Function

    <Fact>
    Public Sub MissingFileAndFailingStatements()
        Dim mgr As New CeManager
        ' This path is never created, so opening it fails and IsOpen stays False, with no
        ' exception reaching the test.
        mgr.OpenDatabase("Data Source=" & Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sdf") & ";")
        Assert.False(mgr.IsOpen)

        mgr.OpenDatabase(NewDatabase())
        Assert.True(mgr.IsOpen)
        ' The failures take three forms: ExecuteNonQuery gives -1, ExecuteSingleItemQuery gives
        ' Nothing, and only ExecuteQuery throws, naming the table.
        Assert.Equal(-1, mgr.ExecuteNonQuery("Insert Into NoSuchTable (A) Values (1)"))
        Assert.Null(mgr.ExecuteSingleItemQuery("Select A From NoSuchTable"))
        Dim ex As SqlCeException = Assert.Throws(Of SqlCeException)(Function() mgr.ExecuteQuery("Select A From NoSuchTable"))
        Assert.Contains("NoSuchTable", ex.Errors(0).Message)
        mgr.CloseDatabase()
    End Sub

    <Fact>
    Public Sub TSqlWrittenForSqlServerKeepsItsMeaning()
        Dim mgr As New CeManager
        mgr.OpenDatabase(NewDatabase())
        ' SQL Server DDL with [dbo], bracketed types, CLUSTERED and ON [PRIMARY] is accepted as
        ' written.
        mgr.ExecuteNonQuery("CREATE TABLE [dbo].[ActionLog] ([_ID] [int] IDENTITY(1,1) NOT NULL, [TimeStamp] [datetime] NULL, " &
                            "[UserID] [nvarchar](50) NULL, [AssetID] [int] NULL, [OOS] [bit] NULL, " &
                            "CONSTRAINT [PK_ActionLog] PRIMARY KEY CLUSTERED ([_ID] ASC)) ON [PRIMARY]")

        ' Dates as culture text and as DateToInsertValue writes them, quoted numbers, '' into int and
        ' datetime, 'True'/'False' into bit, two statements in one batch, names in any case.
        Dim day As New Date(2026, 12, 1)
        ' Both statements count, giving 2. The second date is 11/30/2026 23:00 written with hh and
        ' no AM/PM, so it reads back as 11:00 AM. Its '' AssetID reads back as 0, and it takes _ID
        ' 2 after the first statement's 1.
        Assert.Equal(2, mgr.ExecuteNonQuery("Insert Into ActionLog (TimeStamp, UserID, AssetID, OOS) Values ('" & day.AddHours(15).ToString & "', 'in', '5', 'True'); " &
                                            "Insert Into actionlog (timestamp, userid, assetid, oos) Values ('" & day.AddHours(-1).ToString("MM/dd/yyy hh:mm:ss") & "', 'before', '', 'False')"))
        ' '' into datetime reads back as 1900-01-01, and lowercase 'false' goes into bit.
        Assert.Equal(1, mgr.ExecuteNonQuery("Insert Into ActionLog (TimeStamp, UserID, AssetID, OOS) Values ('', N'empty', 7, 'false')"))
        Dim cmd As SqlCeCommand = mgr.NewCommand()
        cmd.Parameters.AddWithValue("@d", day.AddDays(1).AddHours(8))
        ' The parameter row is dated 12/2 08:00, the latest of the four.
        Assert.Equal(1, mgr.ExecuteNonQuery(cmd, "Insert Into ActionLog (TimeStamp, UserID) Values (@d, 'param')"))

        ' A day's range against short-date literals, order by date, TOP, ISNULL, bit as 0.
        Assert.Equal(1, mgr.ExecuteCountQuery("Select Count(*) From ActionLog Where TimeStamp >= '" & day.ToShortDateString & "' And TimeStamp < '" & day.AddDays(1).ToShortDateString & "'"))
        ' The 'empty' row's 1900-01-01 is the earliest date, so it comes first.
        Assert.Equal("empty", mgr.ExecuteSingleItemQuery("Select Top 1 UserID From ActionLog Order By TimeStamp"))
        Assert.Equal("param", mgr.ExecuteSingleItemQuery("SELECT TOP (1) UserID FROM ActionLog ORDER BY TimeStamp DESC"))
        ' 'before' and 'empty' hold false. 'in' holds True, and 'param' has NULL, which = 0
        ' doesn't match.
        Assert.Equal(2, mgr.ExecuteCountQuery("Select Count(*) From ActionLog Where OOS = 0"))
        ' 'param' left OOS NULL, so ISNULL gives 1.
        Assert.Equal(1, mgr.ExecuteSingleIntegerQuery("Select ISNULL(OOS, 1) From ActionLog Where UserID = 'param'"))
        ' The '' stored into 'empty''s TimeStamp comes back as 1900-01-01.
        Assert.Equal(New Date(1900, 1, 1), SqlCeConnectionManager.GetDateValue(mgr.ExecuteSingleItemQuery("Select TimeStamp From ActionLog Where UserID = 'empty'"), Nothing))

        ' Read back with the declared types.
        Dim r As SqlCeDataReader = mgr.ExecuteQuery("Select _ID, TimeStamp, AssetID, OOS From ActionLog Where UserID = 'before'")
        Assert.True(r.Read())
        Assert.Equal({"int", "datetime", "int", "bit"}, Enumerable.Range(0, 4).Select(Function(i) r.GetDataTypeName(i)).ToArray())
        Assert.Equal(New Object() {2, New Date(2026, 11, 30, 11, 0, 0), 0, False}, Enumerable.Range(0, 4).Select(Function(i) r(i)).ToArray())
        ' The reader is closed before the backup runs on the same manager.
        r.Close()

        Dim backup As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bak")
        ' The BACKUP statement must leave a file at the given path.
        mgr.ExecuteNonQuery("BACKUP DATABASE Armory TO DISK = '" & backup & "'")
        Assert.True(File.Exists(backup))
        mgr.CloseDatabase()
    End Sub

End Class
