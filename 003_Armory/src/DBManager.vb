' Gives the rest of the program one object for reading and writing a database of assets,
' employees, qualifications, locations, inventories and action logs, each method building one SQL
' string and running it through the shared DataAccess in DA. Text values are put in single quotes
' after EscapeSqlValue doubles any quote inside them; numbers, dates and table names are joined
' into the SQL as they are. A second database, a SQL Server Compact file at
' My.Settings.SQLCEFileLocation, is built and filled by CreateSQLCEDatabase and PopulateCEDB. Rows
' changed in that file carry RowTransferred = 0, and deletions are recorded in DeletedMobily;
' SyncMobileToMainDB later sends both back to the main database. Most reads store their result in
' the shared oDS field, and most failures are logged and then rethrown wrapped in an exception
' that names the method.
Imports System.IO
Imports NapexCommon
Imports RenleTro
Imports System.Data.SqlServerCe


''' <summary>
''' Each instance talks to one database through DA. The sync methods create further instances, one
''' on the mobile file and one on My.Settings.SQLConnectionString, so that they can read from one
''' database and write to the other.
''' </summary>
Public Class DBManager
    ''' <summary>
    ''' Public so that sync code can run statements on another instance's connection through DBM.DA.
    ''' If a constructor fails, this stays Nothing. Every later call then raises a
    ''' NullReferenceException, which that method's own Catch wraps and rethrows.
    ''' </summary>
    Public DA As NapexCommon.DataAccess
    ''' <summary>
    ''' Holds the DataSet of the latest query on this instance. Most read methods overwrite it, so a
    ''' table taken from it is only current until the next query.
    ''' </summary>
    Private oDS As DataSet
    ''' <summary>
    ''' Used only as the class label in the log message of Get_InventoryMaster_All.
    ''' </summary>
    Const Name As String = "DBManager"

    ''' <summary>
    ''' Builds a SQL Server connection string from the DB settings with CreateConnectionString. A
    ''' failure is logged as critical and not thrown, so the caller still receives an object, with
    ''' DA left as Nothing.
    ''' </summary>
    Public Sub New()
        Try
            DA = New NapexCommon.DataAccess(0, CreateConnectionString(My.Settings.DBServerName, My.Settings.DBName, My.Settings.DBUserID, My.Settings.DBPassWord), False)
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Exception in DBManager.New: {0}", getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' CS is used as given. Callers in this class pass True together with "Data Source=" plus the
    ''' mobile file path to reach the Compact file, and pass My.Settings.SQLConnectionString with
    ''' the default False for the main database.
    ''' </summary>
    Public Sub New(ByVal CS As String, Optional ByVal useCompact As Boolean = False)
        Try
            If useCompact = False Then
                DA = New NapexCommon.DataAccess(0, CS, False)
            Else
                DA = New NapexCommon.DataAccess(2, CS, True)
            End If
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Exception in DBManager.New: {0}", getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, but the server, database name and credentials come
    ''' from the caller instead of My.Settings.
    ''' </summary>
    Public Sub New(ByVal DBServer As String, ByVal DBName As String, ByVal DBUserID As String, ByVal DBPW As String)
        Try
            DA = New NapexCommon.DataAccess(0, CreateConnectionString(DBServer, DBName, DBUserID, DBPW), False)
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Exception in DBManager.New: {0}", getFullErrorMessage(ex))
        End Try
    End Sub

#Region "Database Sync - Mobile to Main"


#Region "Top Level Methods"

    ''' <summary>
    ''' BackUpDir is placed inside the quoted TO DISK target with its quotes doubled, so it is the
    ''' backup file path as seen by the database server. The database name comes from
    ''' My.Settings.DBName, not from the connection the caller chose. Errors are logged and rethrown
    ''' wrapped.
    ''' </summary>
    Public Function BackUpDatabase(ByVal BackUpDir As String) As Boolean
        Dim SQlStr As String = ""
        Dim NumOfRecords As Integer = 0

        Try
            SQlStr = "BackUp Database " + My.Settings.DBName + " To disk = '" + EscapeSqlValue(BackUpDir) + "'"
            ' BACKUP changes no rows, so success reports -1; a failed backup throws.
            NumOfRecords = DA.ExecuteNonQuery(SQlStr)
            Return NumOfRecords = -1
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.gethistory: {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function

    ''' <summary>
    ''' Tables are checked in DBTables order, and the first table holding a row with RowTransferred
    ''' = 0 ends the search with True. Rows whose flag is null are not matched by this query. An
    ''' exception is logged and not thrown, and the function then returns False, the default for
    ''' Boolean.
    ''' </summary>
    Public Function MobileRecordsToTransfer() As Boolean
        Dim SQlStr As String = ""
        Dim NumberOfRecords As Integer = 0
        ' A separate DataAccess is opened on the mobile file here, so this check reads the Compact
        ' file whatever database DA points at.
        Dim CeDataAccess As New NapexCommon.DataAccess(2, "Data Source=" + My.Settings.SQLCEFileLocation + ";")

        Try
            For Each _tableName As String In DBTables
                SQlStr = "Select * from " + _tableName + " Where RowTransferred = 0"
                Me.oDS = CeDataAccess.ExecuteQuery(SQlStr)
                ' The Nothing check guards a query that returned no DataSet. When a DataSet is
                ' returned, Tables(0) is read without further checks.
                If Me.oDS IsNot Nothing AndAlso Me.oDS.Tables(0).Rows.Count > 0 Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, "Error in MobileRecordsToTransfer:  " + getFullErrorMessage(ex))
        Finally
            CeDataAccess = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Creates the SQL Server Compact file at My.Settings.SQLCEFileLocation, builds its tables from
    ''' the scripts in the resources, and fills it when CopyData is True. Returns True once all
    ''' tables are created. A failed sync or delete of the old file, or any failing script, gives False.
    ''' Problems during the copy are reported by PopulateCEDB and do not change the result.
    ''' </summary>
    Public Function CreateSQLCEDatabase(ByVal CreateNewDB As Boolean, ByVal CopyData As Boolean) As Boolean
        ' One connection string serves both the engine, which creates the file, and the
        ' connection, which runs the table scripts. Both therefore act on the same path.
        Dim ConnectionString As String = "Data Source=" + My.Settings.SQLCEFileLocation + ";"
        Dim SQLCEConnection As New SqlCeConnection(ConnectionString)

        Dim SQLCECommand As New SqlCeCommand

        Dim engine As New SqlCeEngine(ConnectionString)

        ' With CreateNewDB False, no existing file is deleted and no sync is offered.
        ' CreateDatabase below still runs, and if a file already exists at the path its failure is
        ' caught by the lower Catch, which reports it and returns False.
        If CreateNewDB Then
            Try
                If File.Exists(My.Settings.SQLCEFileLocation) Then
                    ' Untransferred rows are offered for sync before the old file goes. Unless the
                    ' sync fails, the file is deleted whatever the answer, so answering No discards
                    ' those rows, as the message says.
                    If MobileRecordsToTransfer() Then
                        If MsgBox("There are records to transfer back to the main database.  You must do that before creating the mobile database.  Would you like to transfer records? " + vbCrLf + "(If you choose no, the data will be lost)", MsgBoxStyle.YesNo, "Transfer?") = MsgBoxResult.Yes Then
                            ' Exit Function returns False, the Boolean default. This makes the
                            ' caller see a failure, and the old file is kept.
                            If Not SyncMobileToMainDB() Then Exit Function
                        End If
                    End If
                    ' If the sync above fails, or throws and control jumps to the Catch below, the
                    ' old file is kept and the function returns False.
                    File.Delete(My.Settings.SQLCEFileLocation)
                End If

            Catch ex As Exception
                ' Reached when the sync throws or the file cannot be deleted, for example while
                ' another process holds it open. The function then returns False before anything
                ' is created.
                MsgBox("Can't delete existing mobile database to create a new one.  Please either delete manually, or find out what is using it and stop it.  Location = " + My.Settings.SQLCEFileLocation)
                Exit Function
            End Try
        End If
        Try
            ' Creates an empty database file at the configured path. The tables below are added to
            ' it one script at a time.
            engine.CreateDatabase()
            SQLCECommand.Connection = SQLCEConnection

            ' Create tables in the mobile Database
            ' 1. Open connection
            ' 2. create command.
            ' 3. create table
            ' 4. close connection

            SQLCEConnection.Open()
            ' The table scripts are stored as resource strings and run in this order on one open
            ' connection. If a script fails, the later ones are skipped and the file is left with
            ' only the earlier tables. The function still returns False through the Catch.
            SQLCECommand.CommandText = My.Resources.CreateTableAssetQualXRef
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableAssets
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableAssetTypes
            SQLCECommand.ExecuteNonQuery()

            SQLCECommand.CommandText = My.Resources.CreateTableEmployeeQualXRef
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableEmployees
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableInventoryDetail
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableInventoryMaster
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableLocations
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableQualifications
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableTagAssociation
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableUserAccessLog
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableUsers
            SQLCECommand.ExecuteNonQuery()
            SQLCECommand.CommandText = My.Resources.CreateTableActionLog
            SQLCECommand.ExecuteNonQuery()
            ' DeletedMobily is created in the new file as well. Deletions made while working on
            ' the mobile file are recorded there for SyncMobileToMainDB to replay later.
            SQLCECommand.CommandText = My.Resources.CreateTableDeletedMobily
            SQLCECommand.ExecuteNonQuery()

            If CopyData Then
                ' The result of PopulateCEDB is not checked. Copy errors are shown to the user
                ' there and do not change the True returned below.
                Call PopulateCEDB()
            End If

            ' The Finally block still runs after this Return, so the connection is closed before
            ' the caller receives True.
            Return True

        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Error, "Error creating CE DB", getFullErrorMessage(ex))

            MsgBox(ex.Message)
            ' Writes the script that was running when the failure happened, because CommandText
            ' still holds it after the exception.
            Console.WriteLine(SQLCECommand.CommandText)
        Finally
            ' Runs on every path. Close on an ADO.NET connection that never opened does nothing,
            ' so the early failures above also pass through here without a new error.
            SQLCEConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Each table named in DBTables is read in full from the main database and written into the
    ''' mobile file. The first exception stops the remaining tables and is shown in a message box
    ''' instead of being thrown.
    ''' </summary>
    Public Function PopulateCEDB() As Boolean
        ' Iterate through all tables in the main database into a dataset
        ' Then copy each table from the dataset into the mobile database

        Dim CeDataAccess As New NapexCommon.DataAccess(2, "Data Source=" + My.Settings.SQLCEFileLocation + ";", True)
        Dim SQLStr As String = ""

        Try
            For Each _tableName As String In DBTables
                ' The rows come from My.Settings.SQLConnectionString, not from DA.
                ' InsertTableRowsToCE writes the literal 1 into the RowTransferred column, so
                ' every copied row starts out clean in the mobile file whatever its value on the
                ' server.
                Dim rows As DataRowCollection = GetTableRowsFromSQLServer(_tableName)
                ' False leaves the main database's RowTransferred flags as they are. True would
                ' make InsertTableRowsToCE set the flag on every row of that table on the server.
                InsertTableRowsToCE(_tableName, rows, False)
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

            CeDataAccess = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies rows read from the mobile file into the main database. Users, Assets and Employees
    ''' are looked up first and then updated or inserted; every other table is only inserted. A row
    ''' of those other tables sent twice is inserted twice, or fails on the server's own
    ''' constraints. A row whose insert fails stays untransferred, and the result is then False.
    ''' </summary>
    Public Function InsertTableRowsToSqlServer(ByVal TableName As String, ByVal TableRows As DataRowCollection) As Boolean
        ' Insert dirty rows into main database, updating if necessary


        Dim SQLStr As String = ""
        ' Holds the column list and the values list separately while one INSERT is being built.
        ' Both are joined at the end of each row.
        Dim ValuesStr As String = ""
        ' Collects the mobile _ID of each row whose INSERT failed, so that only those rows can be
        ' flagged again for the next sync.
        Dim Failed As New List(Of Object)
        ' DBMCE writes the RowTransferred flags back into the mobile file. DBM looks up and writes
        ' rows in the main database.
        Dim DBMCE As New DBManager("Data Source=" + My.Settings.SQLCEFileLocation + ";", True)
        Dim DBM As New DBManager(My.Settings.SQLConnectionString)

        Try

            ' The table name is compared in upper case, so "Users", "USERS" and "users" all take
            ' the same branch.
            Select Case TableName.ToUpper
                Case "USERS"
                    For Each _dr As DataRow In TableRows
                        ' The lookup runs on the main database. The UserID value decides between
                        ' an UPDATE of that user and an INSERT of a new row.
                        If DBM.UserExists(_dr("UserID").ToString) Then
                            ' Do an update
                            SQLStr = "Update Users Set "
                            For Each _dc As DataColumn In _dr.Table.Columns
                                ' _ID is the mobile file's own row number and is left out of both
                                ' statements. The main database keeps or assigns its own _ID.
                                If _dc.ColumnName <> "_ID" Then
                                    If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        SQLStr = SQLStr + _dc.ColumnName + " = 1, '"
                                    Else
                                        SQLStr = SQLStr + _dc.ColumnName + " = '" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                    End If
                                End If
                            Next
                            ' With columns UserID, Name and RowTransferred last, the text ends
                            ' "Name = 'b', RowTransferred = 1, '", and cutting three characters
                            ' leaves "Name = 'b', RowTransferred = 1". The WHERE clause is then
                            ' added.
                            SQLStr = SQLStr.Substring(0, SQLStr.Length - 3)
                            SQLStr = SQLStr + " Where UserID = '" + EscapeSqlValue(_dr("UserID").ToString) + "'"
                            ' An UPDATE is not wrapped in its own Try, so a failure here goes to
                            ' the outer Catch. The whole table then skips the flag updates below
                            ' and stays marked dirty for the next sync.
                            DBM.DA.ExecuteNonQuery(SQLStr)
                        Else
                            ' do an insert (copy to main db and set flag in local db'
                            ValuesStr = ""
                            ' Every value is sent as a quoted string and the server converts it to
                            ' the column's type. RowTransferred is the only unquoted value and is
                            ' always 1 on the server.
                            SQLStr = "Insert Into " + TableName + " ("
                            For Each _dc As DataColumn In _dr.Table.Columns
                                If _dc.ColumnName <> "_ID" Then
                                    SQLStr = SQLStr + _dc.ColumnName + ", "
                                    If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        ValuesStr = ValuesStr + "1" + ", "
                                    Else
                                        ValuesStr = ValuesStr + "'" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                    End If
                                End If
                            Next
                            ' Cutting two characters removes the trailing ", " from each list. For
                            ' example, "(UserID, RowTransferred, " and "'a', 1, " become "Insert
                            ' Into Users (UserID, RowTransferred) Values ('a', 1)".
                            SQLStr = SQLStr.Substring(0, SQLStr.Length - 2)
                            ValuesStr = ValuesStr.Substring(0, ValuesStr.Length - 2)
                            SQLStr = SQLStr + ") Values (" + ValuesStr + ")"
                            Try
                                DBM.DA.ExecuteNonQuery(SQLStr)
                            Catch ex As Exception
                                Console.WriteLine(getFullErrorMessage(ex))
                                Console.Write(SQLStr)
                                ' A failed INSERT is written to the console and recorded by its
                                ' mobile _ID, and the loop goes on with the next row instead of
                                ' stopping the table.
                                Failed.Add(_dr("_ID"))
                            End Try
                        End If
                    Next
                Case "ASSETS"
                    For Each _dr As DataRow In TableRows
                        ' Assets are matched on TagID through the String overload of AssetExists,
                        ' not on _ID, because the two databases number their rows separately.
                        If DBM.AssetExists(_dr("TagID").ToString) Then
                            ' Do an update
                            SQLStr = "Update Assets Set "
                            For Each _dc As DataColumn In _dr.Table.Columns
                                If _dc.ColumnName <> "_ID" Then
                                    If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        SQLStr = SQLStr + _dc.ColumnName + " = 1, '"
                                    Else
                                        SQLStr = SQLStr + _dc.ColumnName + " = '" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                    End If
                                End If
                            Next
                            SQLStr = SQLStr.Substring(0, SQLStr.Length - 3)
                            SQLStr = SQLStr + " Where TagID = '" + EscapeSqlValue(_dr("TagID").ToString) + "'"
                            DBM.DA.ExecuteNonQuery(SQLStr)
                        Else
                            ' do an insert (copy to main db and set flag in local db'
                            ValuesStr = ""
                            SQLStr = "Insert Into " + TableName + " ("
                            For Each _dc As DataColumn In _dr.Table.Columns
                                If _dc.ColumnName <> "_ID" Then
                                    If TableName.ToUpper = "QUALIFICATIONS" And _dc.ColumnName = "QualID" Then
                                        ' Don't include the QualID field, it is autogenerated in the Qualifications table
                                    Else
                                        SQLStr = SQLStr + _dc.ColumnName + ", "
                                        If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                            ValuesStr = ValuesStr + "1" + ", "
                                        Else
                                            ValuesStr = ValuesStr + "'" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                        End If
                                    End If
                                End If
                            Next
                            SQLStr = SQLStr.Substring(0, SQLStr.Length - 2)
                            ValuesStr = ValuesStr.Substring(0, ValuesStr.Length - 2)
                            SQLStr = SQLStr + ") Values (" + ValuesStr + ")"
                            Try
                                DBM.DA.ExecuteNonQuery(SQLStr)
                            Catch ex As Exception
                                Console.WriteLine(getFullErrorMessage(ex))
                                Console.Write(SQLStr)
                                Failed.Add(_dr("_ID"))
                            End Try
                        End If
                    Next
                Case "EMPLOYEES"
                    For Each _dr As DataRow In TableRows
                        ' Employees are matched on TagID in the main database, like Assets.
                        If DBM.EmployeeExists(_dr("TagID").ToString) Then
                            ' Do an update
                            SQLStr = "Update Employees Set "
                            For Each _dc As DataColumn In _dr.Table.Columns
                                If _dc.ColumnName <> "_ID" Then
                                    If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        SQLStr = SQLStr + _dc.ColumnName + " = 1, '"
                                    Else
                                        SQLStr = SQLStr + _dc.ColumnName + " = '" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                    End If
                                End If
                            Next
                            SQLStr = SQLStr.Substring(0, SQLStr.Length - 3)
                            SQLStr = SQLStr + " Where TagID = '" + EscapeSqlValue(_dr("TagID").ToString) + "'"
                            DBM.DA.ExecuteNonQuery(SQLStr)
                            ValuesStr = ""
                        Else
                            ' do an insert (copy to main db and set flag in local db'
                            ValuesStr = ""
                            SQLStr = "Insert Into " + TableName + " ("
                            For Each _dc As DataColumn In _dr.Table.Columns
                                If _dc.ColumnName <> "_ID" Then
                                    SQLStr = SQLStr + _dc.ColumnName + ", "
                                    If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        ValuesStr = ValuesStr + "1" + ", "
                                    Else
                                        ValuesStr = ValuesStr + "'" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                    End If
                                End If
                            Next
                            SQLStr = SQLStr.Substring(0, SQLStr.Length - 2)
                            ValuesStr = ValuesStr.Substring(0, ValuesStr.Length - 2)
                            SQLStr = SQLStr + ") Values (" + ValuesStr + ")"
                            Try
                                DBM.DA.ExecuteNonQuery(SQLStr)
                            Catch ex As Exception
                                Console.WriteLine(getFullErrorMessage(ex))
                                Console.Write(SQLStr)
                                Failed.Add(_dr("_ID"))
                            End Try
                        End If
                    Next
                ' Every other table is insert only, with no lookup, so the server's own keys and
                ' constraints decide whether a row sent again is accepted. For Qualifications,
                ' QualID is left out so the server supplies it.
                Case Else
                    For Each _dr As DataRow In TableRows
                        ValuesStr = ""
                        SQLStr = "Insert Into " + TableName + " ("
                        For Each _dc As DataColumn In _dr.Table.Columns
                            If _dc.ColumnName <> "_ID" Then
                                If TableName.ToUpper = "QUALIFICATIONS" And _dc.ColumnName = "QualID" Then
                                    ' Don't include the QualID field, it is autogenerated in the Qualifications table
                                Else
                                    SQLStr = SQLStr + _dc.ColumnName + ", "
                                    If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        ValuesStr = ValuesStr + "1" + ", "
                                    Else
                                        ValuesStr = ValuesStr + "'" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                                    End If
                                End If
                            End If
                        Next
                        SQLStr = SQLStr.Substring(0, SQLStr.Length - 2)
                        ValuesStr = ValuesStr.Substring(0, ValuesStr.Length - 2)
                        SQLStr = SQLStr + ") Values (" + ValuesStr + ")"
                        Try
                            DBM.DA.ExecuteNonQuery(SQLStr)
                        Catch ex As Exception
                            Console.WriteLine(getFullErrorMessage(ex))
                            Console.Write(SQLStr)
                            Failed.Add(_dr("_ID"))
                        End Try

                    Next
            End Select
            ' Marks every row of the mobile table as transferred, not just the rows sent above, then
            ' puts back the rows whose insert failed, so the next sync sends them again.
            SQLStr = "Update " + TableName + " Set RowTransferred = 1"
            DBMCE.DA.ExecuteNonQuery(SQLStr)
            For Each ID As Object In Failed
                DBMCE.DA.ExecuteNonQuery("Update " + TableName + " Set RowTransferred = 0 Where _ID = @p0", ID)
            Next

            ' True only when no row failed to insert. Rows that failed were set back to
            ' RowTransferred = 0 above and are sent again at the next sync.
            Return Failed.Count = 0
        Catch ex As Exception
            ' The error is logged here and rethrown wrapped. SyncMobileToMainDB catches it for
            ' this table and goes on with the next one.
            AppLogger.LogMsg(Logger.LogLevel.Error, getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        Finally
            DBM = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds one INSERT per row into the mobile file, leaving out _ID and, for Qualifications,
    ''' QualID. The RowTransferred column gets the literal 1. A row whose INSERT fails is only
    ''' written to the console, so the method returns True even when some rows were not copied.
    ''' </summary>
    Public Function InsertTableRowsToCE(ByVal TableName As String, ByVal TableRows As DataRowCollection, ByVal MarkAsTransferred As Boolean) As Boolean

        Dim SQLStr As String = ""
        Dim ValuesStr As String = ""
        Dim DBMCE As New DBManager("Data Source=" + My.Settings.SQLCEFileLocation + ";", True)
        Dim DBM As New DBManager(My.Settings.SQLConnectionString)

        Try
            For Each _dr As DataRow In TableRows
                ValuesStr = ""
                SQLStr = "Insert Into " + TableName + " ("
                For Each _dc As DataColumn In _dr.Table.Columns
                    If _dc.ColumnName <> "_ID" Then
                        If TableName.ToUpper = "QUALIFICATIONS" And _dc.ColumnName = "QualID" Then
                            ' Don't include the QualID field, it is autogenerated in the Qualifications table
                        Else
                            SQLStr = SQLStr + _dc.ColumnName + ", "
                            If _dc.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                ValuesStr = ValuesStr + "1" + ", "
                            Else
                                ValuesStr = ValuesStr + "'" + EscapeSqlValue(_dr(_dc.ColumnName).ToString) + "', "
                            End If
                        End If
                    End If
                Next
                ' Same trimming as in InsertTableRowsToSqlServer: two characters remove the
                ' trailing ", " from the column list and from the values list.
                SQLStr = SQLStr.Substring(0, SQLStr.Length - 2)
                ValuesStr = ValuesStr.Substring(0, ValuesStr.Length - 2)
                SQLStr = SQLStr + ") Values (" + ValuesStr + ")"
                Try
                    DBMCE.DA.ExecuteNonQuery(SQLStr)
                Catch ex As Exception
                    Console.WriteLine(getFullErrorMessage(ex))
                    Console.Write(SQLStr)
                End Try

            Next

            ' The UPDATE runs through DBM, the main database, and sets the flag on every row of
            ' that table there, not only on the rows just copied.
            If MarkAsTransferred Then
                SQLStr = "Update " + TableName + " Set RowTransferred = 1"
                Dim x As Integer = DBM.DA.ExecuteNonQuery(SQLStr)
            End If

            Return True
        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        Finally
            DBM = Nothing
            DBMCE = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads through a new DBManager on My.Settings.SQLConnectionString, so the rows always come
    ''' from the main database even when this instance points at the mobile file. The result is also
    ''' left in this instance's oDS.
    ''' </summary>
    Public Function GetTableRowsFromSQLServer(ByVal TableName As String) As DataRowCollection


        Dim SQLStr As String = ""
        Try
            SQLStr = "Select * from " + TableName
            Me.oDS = New DBManager(My.Settings.SQLConnectionString).DA.ExecuteQuery(SQLStr)
            Return Me.oDS.Tables(0).Rows
        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, "Error getting Table Rows:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function

    ''' <summary>
    ''' A row counts as dirty when RowTransferred is 0 or null. The rows keep their _ID column,
    ''' which InsertTableRowsToSqlServer needs to flag failed rows again.
    ''' </summary>
    Public Function GetDirtyRowsFromSQLCE(ByVal Tablename As String) As DataRowCollection
        Dim SQLStr As String = ""
        Dim CeDataAccess As New NapexCommon.DataAccess(2, "Data Source=" + My.Settings.SQLCEFileLocation + ";")
        Try
            SQLStr = "Select * from " + Tablename + " Where RowTransferred is null OR RowTransferred = 0"
            Me.oDS = CeDataAccess.ExecuteQuery(SQLStr)
            Return Me.oDS.Tables(0).Rows
        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, "Error getting Dirty Rows:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function
    ' This routine used Changed table to build up a list of table and rows that need to be given to sql server
    ' It assumes that local changes are more recent than the sql server record.  Tests need to be put in place
    ' to see if a change has also been made to the main database.
    Public Function SyncMobileToMainDB() As Boolean
        Dim SQLStr As String = ""
        Dim drs As DataRowCollection = Nothing
        Dim NumOfRecords As Integer = 0
        Dim _dt As String
        Dim AllTransferred As Boolean = True
        Try
            ' Without the mobile file there is nothing to send. The user is told, and the function
            ' returns False without throwing.
            If Not File.Exists(My.Settings.SQLCEFileLocation) Then
                MsgBox("Can't find remote database:  " + My.Settings.SQLCEFileLocation)
                Exit Function
            End If

            ' Each table is handled on its own. An error in one table (already logged where it was
            ' thrown) doesn't stop the remaining tables, and the sync then reports that not all
            ' data went across.
            For Each _dt In DBTables
                Try
                    If _dt.ToUpper = "ASSETS" Then

                    End If

                    ' Each table's dirty rows are read from the mobile file and sent to the main
                    ' database. Tables with no dirty rows are skipped without touching their
                    ' flags.
                    drs = GetDirtyRowsFromSQLCE(_dt)
                    If drs IsNot Nothing AndAlso drs.Count > 0 Then
                        ' Counts every row that was sent, including rows whose INSERT failed. The
                        ' total is shown only in the message for a complete transfer.
                        NumOfRecords += drs.Count
                        If Not InsertTableRowsToSqlServer(_dt, drs) Then AllTransferred = False
                    End If
                Catch ex As Exception
                    AllTransferred = False
                End Try
            Next


            ' determine if there are entries in the deleted table
            Dim ds As DataSet
            ' DeletedMobily is read from the mobile file and replayed on the main database.
            Dim DBMCE As New DBManager("Data Source=" + My.Settings.SQLCEFileLocation + ";", True)
            Dim DBM As New DBManager(My.Settings.SQLConnectionString)
            ' Deletions are replayed after the tables are copied. They run even when some tables
            ' failed, and AllTransferred does not reflect them.
            ds = DBMCE.DA.ExecuteQuery("Select * from DeletedMobily")
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                ' There are some deletes to in apply
                If MsgBox("There are items that were deleted while in mobile mode.  Would you like to delete them in the main database?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    SQLStr = ""
                    For Each dr As DataRow In ds.Tables(0).Rows
                        ' Each ItemTable value selects which key ItemID is matched against. It is
                        ' TagID for assets and employees, UserID for users, and the employee or
                        ' asset number for the qualification links, which matches how the delete
                        ' methods record their entries.
                        Select Case dr("ItemTable").ToString.ToUpper
                            Case "ASSETS"
                                SQLStr = "DELETE FROM ASSETS WHERE TagID = '" + EscapeSqlValue(dr("ItemID").ToString) + "'"
                            Case "EMPLOYEES"
                                SQLStr = "Delete from Employees Where TagID = '" + EscapeSqlValue(dr("ItemID").ToString) + "'"
                            Case "USERS"
                                SQLStr = "Delete from Users Where UserID = '" + EscapeSqlValue(dr("ItemID").ToString) + "'"
                            Case "EMPLOYEEQUALXREF"
                                SQLStr = "Delete from EmployeeQualXref Where EmployeeID = '" + EscapeSqlValue(dr("ItemID").ToString) + "'"
                            Case "ASSETQUALXREF"
                                SQLStr = "Delete from AssetQualXRef Where AssetID = '" + EscapeSqlValue(dr("ItemID").ToString) + "'"
                        End Select

                        ' An entry that removes no row, for example because it is already gone
                        ' from the main database, is only logged and does not stop the loop.
                        If DBM.DA.ExecuteNonQuery(SQLStr) = 0 Then
                            AppLogger.LogMsg(Logger.LogLevel.Error, "Error deleting item from mobile deletions")
                        End If
                    Next

                    ' Clear out the records in the deleted details table
                    If DBMCE.DA.ExecuteNonQuery("Delete from DeletedMobily") = 0 Then
                        MsgBox("Items where not deleted from the mobile flag table.")
                    End If
                Else
                    ' Answering No leaves DeletedMobily untouched, so the same question comes back
                    ' at the next sync.
                    MsgBox("Items where not deleted.  You will be asked again next time.")
                End If

            End If

            If Not AllTransferred Then
                MsgBox("Some data collected while working disconnected could not be transferred to the main database.  It will be sent again at the next sync.")
                Return False
            End If
            MsgBox("All data collected while working disconnected has been transferred to the main database.  " + NumOfRecords.ToString + " records updated.")
            Return True
        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, "Error in Sync Routine:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

#End Region


#End Region

#Region "Shared Methods"

#Region "ADO Statements"

    ''' <summary>
    ''' Only assets of the given type whose Disposition is 'O' are returned. If no DataSet comes
    ''' back, the result is an empty list rather than Nothing.
    ''' </summary>
    Public Function GetSpecificAssets(ByVal AssetType As String) As List(Of AssetRecord)
        Dim SpecificAssets As New List(Of AssetRecord)
        Dim ds As DataSet
        Dim dr As DataRow

        Try
            ds = DA.ExecuteQuery("Select * from Assets Where AssetType = '" + EscapeSqlValue(AssetType) + "' AND Disposition = 'O'")
            If ds IsNot Nothing Then
                For Each dr In ds.Tables(0).Rows
                    SpecificAssets.Add(New AssetRecord(dr))
                Next
            End If

            Return SpecificAssets
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error loading all assets:  {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' With IncludeOutOfService False, only rows with OutOfService = 0 are read. Each row becomes
    ''' an AssetRecord in the order the server returns them.
    ''' </summary>
    Public Function GetAllAssets(ByVal IncludeOutOfService As Boolean) As List(Of AssetRecord)
        Dim AllAssets As New List(Of AssetRecord)
        Dim ds As DataSet
        Dim SqlStr As String = ""
        Dim dr As DataRow

        Try
            If Not IncludeOutOfService Then
                SqlStr = "Select * from Assets Where OutOfService = 0"
            Else
                SqlStr = "Select * from Assets"
            End If
            ds = DA.ExecuteQuery(SqlStr)
            For Each dr In ds.Tables(0).Rows
                AllAssets.Add(New AssetRecord(dr))
            Next

            Return AllAssets
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error loading all assets:  {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    Public Function GetAllEmployees() As List(Of EmployeeRecord)
        Dim AllEmployees As New List(Of EmployeeRecord)
        Dim ds As DataSet
        Dim dr As DataRow

        Try
            ds = DA.ExecuteQuery("Select * from Employees")
            For Each dr In ds.Tables(0).Rows
                AllEmployees.Add(New EmployeeRecord(dr))
            Next

            Return AllEmployees
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error loading all employees:  {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' If several assets share the TagID, the loop keeps the last row returned. If none match, the
    ''' result is Nothing.
    ''' </summary>
    Public Function GetAssetByTagID(ByVal TagID As String) As AssetRecord
        Dim AssRec As AssetRecord = Nothing
        Dim ds As DataSet
        Dim SqlStr As String
        Dim dr As DataRow

        Try
            SqlStr = String.Format("SELECT  _ID, AssetType, TagID, SerialNumber, Disposition, LastUser, DateIn, DateOut, CurrentUser, InspectionDate1, InspectionDate2, Misc, CheckedOutfor, CurrentUserID, InspectionDate3, Shift, CheckedOutLocation, AuthorizedBy, OutOfService, InServiceDate FROM Assets WHERE     TagID = '{0}'", EscapeSqlValue(TagID))
            ds = DA.ExecuteQuery(SqlStr)
            For Each dr In ds.Tables(0).Rows
                AssRec = New AssetRecord(dr)
            Next
            Return AssRec

        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Critical, "Error getting Asset by Tag ID: {0}", Utilities.getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        Finally
            GetAssetByTagID = AssRec
        End Try

    End Function

    ''' <summary>
    ''' Works like GetAssetByTagID: the last matching row wins, no match gives Nothing, and the rows
    ''' are also left in oDS.
    ''' </summary>
    Public Function GetEmployeeByTagID(ByVal TagID As String) As EmployeeRecord
        Dim EmpRec As EmployeeRecord = Nothing

        Try
            Dim SqlStr As String = "Select * from Employees Where TagID = '" + EscapeSqlValue(TagID) + "'"
            Me.oDS = DA.ExecuteQuery(SqlStr)
            For Each dr As DataRow In Me.oDS.Tables(0).Rows
                EmpRec = New EmployeeRecord(dr)
            Next
            Return EmpRec

        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Critical, "Error getting Employee by Tag ID:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        Finally
            GetEmployeeByTagID = EmpRec
        End Try

    End Function

    ''' <summary>
    ''' Returns only the AssetDescription text of each row, in the order the server returns them.
    ''' </summary>
    Public Function GetAllAssetTypes() As List(Of String)
        Dim AllAssetTypes As New List(Of String)
        Dim ds As DataSet
        Dim dr As DataRow
        Try
            ds = DA.ExecuteQuery("Select * from AssetTypes")
            For Each dr In ds.Tables(0).Rows
                AllAssetTypes.Add(dr("AssetDescription").ToString)
            Next

            Return AllAssetTypes
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting all asset types:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' This overload matches on the numeric _ID. A String argument selects the overload below,
    ''' which matches on TagID instead.
    ''' </summary>
    Public Function AssetExists(ByVal AssetID As Integer) As Boolean
        Try
            Me.oDS = DA.ExecuteQuery("Select * from Assets Where _ID = " & AssetID)
            If Me.oDS.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error finding out if AssetID exists")
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Used by InsertAssRec to refuse a duplicate tag and by the sync to choose between an UPDATE
    ''' and an INSERT.
    ''' </summary>
    Public Function AssetExists(ByVal Tagid As String) As Boolean
        Try
            Me.oDS = DA.ExecuteQuery("Select * from Assets where tagid = '" + EscapeSqlValue(Tagid) + "'")
            If Me.oDS.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error finding out if tag ID exists")
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' True when at least one employee row carries this TagID. The sync uses it to choose between
    ''' UPDATE and INSERT for Employees.
    ''' </summary>
    Public Function EmployeeExists(ByVal TagID As String) As Boolean
        Try

            Me.oDS = DA.ExecuteQuery("Select * from Employees where tagid = '" + EscapeSqlValue(TagID) + "'")
            If Me.oDS.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error finding out if Employee exists")
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

#End Region

#Region "Inventory"
    ''' <summary>
    ''' Returns each distinct inventory date, newest first. When there are no rows, or the DataSet
    ''' holds other than one table, the result is Nothing rather than an empty table, so callers
    ''' must check for it.
    ''' </summary>
    Public Function Get_InventoryMaster_All() As DataTable
        Dim ds As DataSet = Nothing
        Dim dt As DataTable = Nothing
        Try
            Dim SQL As String = "Select distinct InventoryDate from InventoryMaster ORDER BY InventoryDate DESC"
            ds = DA.ExecuteQuery(SQL)
            If ds.Tables.Count = 1 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    dt = ds.Tables(0)
                End If
            End If
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error in {0}.{1}().{2}", Name, New System.Diagnostics.StackFrame().GetMethod().Name, ex.ToString)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' InventoryDate is the current time written by Now.ToString in the current culture's format.
    ''' True only when exactly one row was inserted.
    ''' </summary>
    Public Function InsertInventoryMaster(ByVal InvID As String, ByVal CreatedBy As String, ByVal Location As String) As Boolean
        Dim SQL As String = ""
        Dim RetVal As Boolean
        Try
            SQL = "Insert Into InventoryMaster (InventoryID, InventoryDate, InventoriedBy, Location) VALUES ('" + EscapeSqlValue(InvID) + "', '" + Now.ToString + "', '" + EscapeSqlValue(CreatedBy) + "', '" + EscapeSqlValue(Location) + "')"
            RetVal = DA.ExecuteNonQuery(SQL) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error inserting Inventory Master:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return RetVal
    End Function

    Public Function InsertInventoryDetail(ByVal TagID As String, ByVal InventoryID As String) As Boolean
        Dim SQL As String = ""
        Dim RetVal As Boolean
        Try
            SQL = "Insert Into InventoryDetail (TagID, InventoryID) Values ('" + EscapeSqlValue(TagID) + "', '" + EscapeSqlValue(InventoryID) + "')"
            RetVal = DA.ExecuteNonQuery(SQL) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error inserting Inventory Detail:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return RetVal
    End Function

#End Region

#Region "Create Database Rows"
    ''' <summary>
    ''' StringToInsertValue cuts each field to its maximum length and quotes it. Fields passed False
    ''' become NULL when Nothing, and those passed True become an empty string.
    ''' </summary>
    Public Function InsertAssetInspectionLog(ByVal AssetInspLog As AssetInspectionLog) As Boolean

        Dim RetVal As Boolean = False
        Dim SQLStr As String

        Try

            Const InsertStr As String = "INSERT INTO AssetInspectionLog (TagID, SerialNumber, InspectionType, InspectionDate, InspectedByID, TimeStamp ) VALUES ( {0}, {1}, {2}, {3}, {4}, {5} )"

            SQLStr = String.Format(InsertStr,
                                   StringToInsertValue(AssetInspLog.TagID, 16, False),
                                   StringToInsertValue(AssetInspLog.SerialNumber, 50, False),
                                   StringToInsertValue(AssetInspLog.InspectionType, 20, True),
                                   StringToInsertValue(AssetInspLog.InspectionDate.ToShortDateString, 50, True),
                                   StringToInsertValue(AssetInspLog.InspectedById.ToString, 10, True),
                                   StringToInsertValue(AssetInspLog.TimeStamp.ToString, 50, True))

            ' True only when the INSERT reports exactly one row.
            RetVal = DA.ExecuteNonQuery(SQLStr) = 1

        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.InsertAssetInspectionLog: {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' Supervisor is written as an unquoted 0 or 1. FirearmsInstructor is cut to five characters
    ''' before it is quoted.
    ''' </summary>
    Public Function InsertEmployee(ByVal EmployeeRec As EmployeeRecord) As Boolean


        Const insertstr As String = "INSERT INTO Employees ( LastName, FirstName, TagID, EmployeeID, Shift, FireArmsInstructor, Supervisor ) VALUES ( {0}, {1}, {2}, {3}, {4}, {5}, {6} )"
        Dim Supervisor As Integer = 0
        Dim sqlstr As String
        Try
            If EmployeeRec.Supervisor Then
                Supervisor = 1
            End If
            sqlstr = String.Format(insertstr,
                                        StringToInsertValue(EmployeeRec.LastName, 50, False),
                                        StringToInsertValue(EmployeeRec.FirstName, 50, False),
                                        StringToInsertValue(EmployeeRec.TagID, 16, True),
                                        StringToInsertValue(EmployeeRec.EmployeeId, 50, True),
                                        StringToInsertValue(EmployeeRec.Shift, 50, True),
                                        StringToInsertValue(EmployeeRec.FirearmsInstructor, 5, True),
                                        Supervisor)
            Return DA.ExecuteNonQuery(sqlstr) = 1
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.InsertEmployee: {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' A TagID that already exists is refused before anything is written, with Reason set and False
    ''' returned. New assets always get Disposition 'I', and OutOfService is stored as 1 or 0. If
    ''' the INSERT affects other than one row, False is returned and Reason is left as the caller
    ''' passed it.
    ''' </summary>
    Public Function InsertAssRec(ByVal AssRec As AssetRecord, ByRef Reason As String) As Boolean
        Dim Sqlstr As String
        Dim OOS As Integer
        Try
            If AssetExists(AssRec.TagID) Then
                Reason = "Tag " + AssRec.TagID + " already exists"
                Return False
            End If

            If AssRec.OOS Then
                OOS = 1
            Else
                OOS = 0
            End If

            Sqlstr = "Insert into Assets (AssetType, TagID, SerialNumber, Disposition, DateIn, InspectionDate1, InspectionDate2, Misc, CheckedOutFor, InspectionDate3, Shift, CheckedOutLocation, InServiceDate, OutOfService) Values " +
               " ({0}, {1}, {2}, 'I', {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12} )"

            Sqlstr = String.Format(Sqlstr,
                StringToInsertValue(AssRec.Type, 50, True),
                StringToInsertValue(AssRec.TagID, 16, True),
                StringToInsertValue(AssRec.SerialNumber, 50, True),
                DateToInsertValue(AssRec.DateCheckedIn),
                DateToInsertValue(AssRec.InspectionDate1),
                DateToInsertValue(AssRec.InspectionDate2),
                StringToInsertValue(AssRec.Misc, 100, True),
                StringToInsertValue(AssRec.CheckedOutFor, 50, True),
                DateToInsertValue(AssRec.InspectionDate3),
                StringToInsertValue(AssRec.Shift, 50, True),
                StringToInsertValue(AssRec.CheckedOutLocation, 50, True),
                DateToInsertValue(AssRec.InserviceDate),
                OOS)

            If DA.ExecuteNonQuery(Sqlstr) = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Reason is filled in before the rethrow, so a caller that catches the exception can
            ' still read the message.
            Reason = "Error inserting asset record:  " + getFullErrorMessage(ex)
            Logger.LogMsgUncond(Logger.LogLevel.Critical, "Error inserting asset record:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

#End Region

#Region "Update Database Rows"

    ''' <summary>
    ''' True when at least one Users row has this UserID. If the query returns no DataSet, the
    ''' function ends without a Return and gives False.
    ''' </summary>
    Public Function UserExists(ByVal UserID As String) As Boolean
        Dim SQLStr As String = ""

        Try
            SQLStr = "Select * from Users Where UserID = '" + EscapeSqlValue(UserID) + "'"
            Me.oDS = DA.ExecuteQuery(SQLStr)
            If Me.oDS IsNot Nothing Then
                If Me.oDS.Tables(0).Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, "Error checking if user exists:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Every employee row holding the old tag is moved to the new one. The function returns True if
    ''' any row changed, and False if the old tag was not found.
    ''' </summary>
    Public Function UpdateEmployeeBadge(ByVal OldTID As String, ByVal NewTID As String) As Boolean
        Dim RowsAffected As Integer = 0
        Try
            Dim SQLStr As String = "Update Employees Set TagID = '" + EscapeSqlValue(NewTID) + "' Where TagID = '" + EscapeSqlValue(OldTID) + "'"
            RowsAffected = DA.ExecuteNonQuery(SQLStr)
            If RowsAffected >= 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.UpdateEmployee: {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' The record is matched on _ID (DB_ID). After a successful update, RowTransferred is reset to
    ''' 0, so the row counts as dirty for the next sync when this instance points at the mobile
    ''' file.
    ''' </summary>
    Public Function UpdateEmployee(ByVal EmployeeRec As EmployeeRecord) As Boolean
        Dim NumRowsAffected As Integer = 0
        Dim Supervisor As Integer = 0
        Dim SQLStr1 As String = ""
        Try
            If EmployeeRec.Supervisor Then
                Supervisor = 1
            End If
            Const UpdateStr As String = "UPDATE Employees SET LastName = {1}, FirstName = {2}, TagID = {3}, EmployeeID = {4}, HandGunSerialNumber = {5}, Shift = {6}, FireArmsInstructor = {7}, Supervisor = {8}  WHERE _Id = {0}"
            ' Placeholder {0} is DB_ID, which StringToInsertValue puts in quotes, so the WHERE
            ' compares _Id to a quoted number. {8} is the unquoted 0 or 1 of Supervisor.
            Dim SqlStr As String = String.Format(UpdateStr, _
                                       StringToInsertValue(EmployeeRec.DB_ID, 20, False), _
                                       StringToInsertValue(EmployeeRec.LastName, 50, False), _
                                       StringToInsertValue(EmployeeRec.FirstName, 50, False), _
                                       StringToInsertValue(EmployeeRec.TagID, 16, True), _
                                       StringToInsertValue(EmployeeRec.EmployeeId, 50, True), _
                                       StringToInsertValue(EmployeeRec.HandGunSerialNumber, 50, True), _
                                       StringToInsertValue(EmployeeRec.Shift, 50, True), _
                                       StringToInsertValue(EmployeeRec.FirearmsInstructor, 5, True), _
                                       Supervisor)

            NumRowsAffected = DA.ExecuteNonQuery(SqlStr)
            ' If no row matched DB_ID, the flag step is skipped and False is returned at the end.
            If NumRowsAffected > 0 Then
                SQLStr1 = "Update Employees Set RowTransferred = 0 Where _ID = " & EmployeeRec.DB_ID
                Return DA.ExecuteNonQuery(SQLStr1) > 0
            End If

        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.UpdateEmployee: {0}", ex.Message)
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds a SET clause holding only the fields that carry a value. Strings are written when
    ''' non-empty, users when they have a name, and dates only when later than BadDate, so an unset
    ''' value leaves the stored one alone. CurrentUserID and OutOfService are always written, even when CurrentUserID is 0.
    ''' </summary>
    Public Function UpdateAsset(ByVal AssRec As AssetRecord) As Boolean
        ' The string holds 01 for both day and month, so it becomes January 1 whichever order the
        ' culture reads. Any date not later than it counts as not set.
        Dim BadDate As Date = "01/01/1950"
        Dim SQLStr As String
        Dim rowsaffected As Integer
        Dim sqlstring As String

        Try

            sqlstring = "UPDATE Assets SET "

            ' Handle fields separately rather than all at once

            If AssRec.Type IsNot Nothing AndAlso AssRec.Type <> "" Then sqlstring = sqlstring + "AssetType = '{0}', "
            If AssRec.TagID IsNot Nothing AndAlso AssRec.TagID <> "" Then sqlstring = sqlstring + "TagID = '{1}', "
            If AssRec.SerialNumber IsNot Nothing AndAlso AssRec.SerialNumber <> "" Then sqlstring = sqlstring + "SerialNumber = '{2}', "
            If AssRec.Disposition IsNot Nothing AndAlso AssRec.Disposition <> "" Then sqlstring = sqlstring + "Disposition = '{3}', "
            ' LastUser is written only when first name plus last name is not empty, and the stored
            ' text is its FullName.
            If AssRec.LastUser IsNot Nothing AndAlso (AssRec.LastUser.FirstName & AssRec.LastUser.LastName) <> "" Then sqlstring = sqlstring + "LastUser = '{4}', "

            If IsDate(AssRec.DateCheckedIn) Then
                If AssRec.DateCheckedIn > BadDate Then sqlstring = sqlstring + "DateIn = '{5}', "
            End If

            If IsDate(AssRec.DateCHeckedOut) Then
                If AssRec.DateCHeckedOut > BadDate Then sqlstring = sqlstring + "DateOut = '{6}', "
            End If

            If AssRec.CurrentUser IsNot Nothing AndAlso (AssRec.CurrentUser.FirstName & AssRec.CurrentUser.LastName) <> "" Then sqlstring = sqlstring + "CurrentUser = '{7}', "

            If IsDate(AssRec.InspectionDate1) Then
                If AssRec.InspectionDate1 > BadDate Then sqlstring = sqlstring + "InspectionDate1 = '{8}', "
            End If

            If IsDate(AssRec.InspectionDate2) Then
                If AssRec.InspectionDate2 > BadDate Then sqlstring = sqlstring + "InspectionDate2 = '{9}', "
            End If

            ' In Visual Basic, a Nothing string compares equal to "", so these fields are skipped
            ' both when empty and when Nothing.
            If AssRec.Misc <> "" Then sqlstring = sqlstring + "Misc = '{10}', "
            If AssRec.CheckedOutFor <> "" Then sqlstring = sqlstring + "CheckedOutFor = '{11}', "
            ' CurrentUserID is always written, without quotes, so a record with no current user
            ' stores its value as it is, for example 0.
            sqlstring = sqlstring + "CurrentUserID = {12}, "

            If IsDate(AssRec.InspectionDate3) Then
                If AssRec.InspectionDate3 > BadDate Then sqlstring = sqlstring + "InspectionDate3 = '{13}', "
            End If

            If IsDate(AssRec.InserviceDate) Then
                If AssRec.InserviceDate > BadDate Then sqlstring = sqlstring + "InserviceDate = '{14}', "
            End If

            If AssRec.Shift <> "" Then sqlstring = sqlstring + "Shift = '{15}', "
            If AssRec.CheckedOutLocation <> "" Then sqlstring = sqlstring + "CheckedOutLocation = '{16}', "
            If AssRec.AuthorizedBy <> "" Then sqlstring = sqlstring + "AuthorizedBy = '{17}', "

            ' OutOfService always ends the list, so the SET clause is never empty and never ends
            ' with a comma before WHERE is added.
            If AssRec.OOS Then
                sqlstring = sqlstring + "OutOfService = 1"
            Else
                sqlstring = sqlstring + "OutOfService = 0"
            End If

            If sqlstring.EndsWith(", ") Then
                sqlstring = sqlstring.Substring(0, sqlstring.Length - 2)
            End If

            sqlstring = sqlstring + " Where _ID = {18}"

            ' String.Format evaluates all nineteen arguments, even those whose placeholder was not
            ' added. SerialNumber, Disposition, LastUser and CurrentUser must therefore not be
            ' Nothing, or the call fails and the Catch wraps the error.
            SQLStr = String.Format(sqlstring,
                                        EscapeSqlValue(AssRec.Type),
                                        EscapeSqlValue(AssRec.TagID),
                                        EscapeSqlValue(AssRec.SerialNumber.Trim),
                                        EscapeSqlValue(AssRec.Disposition.Trim),
                                        EscapeSqlValue(AssRec.LastUser.FullName),
                                        AssRec.DateCheckedIn.ToString,
                                        AssRec.DateCHeckedOut.ToString,
                                        EscapeSqlValue(AssRec.CurrentUser.FullName),
                                        AssRec.InspectionDate1,
                                        AssRec.InspectionDate2,
                                        EscapeSqlValue(AssRec.Misc),
                                        EscapeSqlValue(AssRec.CheckedOutFor),
                                        AssRec.CurrentUserID,
                                        AssRec.InspectionDate3,
                                        AssRec.InserviceDate,
                                        EscapeSqlValue(AssRec.Shift),
                                        EscapeSqlValue(AssRec.CheckedOutLocation),
                                        EscapeSqlValue(AssRec.AuthorizedBy),
                                        AssRec.AssetID)


            rowsaffected = DA.ExecuteNonQuery(SQLStr)
            ' Only a single-row update goes on to the flag step. The returned value is True only
            ' if that flag update also touches exactly one row.
            If rowsaffected = 1 Then
                ' Marks the asset as changed, so the sync sends it to the main database when this
                ' instance works on the mobile file.
                sqlstring = "Update Assets Set RowTransferred = 0 Where _ID = " & AssRec.AssetID
                Return DA.ExecuteNonQuery(sqlstring) = 1
            Else
                Return False
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.Critical, "Error updating asset:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns an AssetType for the first row whose AssetDescription equals the name. If there is
    ''' no such row, the function ends without a Return and gives Nothing.
    ''' </summary>
    Public Function GetAssetByName(ByVal assname As String) As AssetType
        Dim oAsset As Asset = Nothing
        Dim SQLStr As String = ""

        Try
            SQLStr = "Select * from AssetTypes Where AssetDescription = '" + EscapeSqlValue(assname) + "'"
            oDS = DA.ExecuteQuery(SQLStr)
            For Each dr As DataRow In Me.oDS.Tables(0).Rows
                Return New AssetType(dr)
            Next
        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.Critical, "Error updating asset:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function

    ''' <summary>
    ''' Every Users row becomes a User object. The rows are also left in oDS.
    ''' </summary>
    Public Function GetAllAppUsers() As List(Of User)
        Dim aUser As User = Nothing
        Dim UserList As New List(Of User)
        Dim dr As DataRow

        Try
            Me.oDS = DA.ExecuteQuery("Select * from Users")
            For Each dr In Me.oDS.Tables(0).Rows
                UserList.Add(New User(dr))
            Next

            Return UserList
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting all app users:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Only assets whose AssetType is exactly 'HandGun' are read, and each serial number appears
    ''' once.
    ''' </summary>
    Public Function GetAllHandGunSerialNumbers() As List(Of String)
        Dim SerialNumbers As New List(Of String)
        Dim SQLStr As String
        Dim dr As DataRow

        Try
            SQLStr = "Select Distinct SerialNumber From Assets Where AssetType = 'HandGun'"
            Me.oDS = DA.ExecuteQuery(SQLStr)
            For Each dr In Me.oDS.Tables(0).Rows
                SerialNumbers.Add(dr("SerialNumber").ToString)
            Next

            Return SerialNumbers
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting all handgun serialnumbers:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Records a deletion so that SyncMobileToMainDB can repeat it on the main database. The row
    ''' goes to whatever database DA points at, and TimeStamp is Now.ToString in the current
    ''' culture. True only for a one-row insert.
    ''' </summary>
    Public Function AddToDeletedMobilyTable(ByVal TableName As String, ByVal ItemID As String) As Boolean
        Dim SQLStr As String = ""
        Dim RetVal As Boolean
        Try
            SQLStr = "Insert Into DeletedMobily (ItemTable, ItemID, TimeStamp) Values ('" + EscapeSqlValue(TableName) + "', '" + EscapeSqlValue(ItemID) + "', '" + Now.ToString + "')"
            RetVal = DA.ExecuteNonQuery(SQLStr) = 1
        Catch ex As Exception
            AppLogger.LogMsg(Logger.LogLevel.Error, "Error inserting item to deletemobily table:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return RetVal
    End Function

#End Region

#Region "Deletions Section"
    ''' <summary>
    ''' True only when exactly one user row was deleted and the deletion was recorded under the
    ''' UserID. Any other outcome ends without a Return and gives False.
    ''' </summary>
    Public Function DeleteUserByID(ByVal UserID As String) As Boolean
        Try
            If DA.ExecuteNonQuery("Delete from Users Where UserID = '" + EscapeSqlValue(UserID) + "'") = 1 Then
                If AddToDeletedMobilyTable("Users", UserID) Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error Deleting User by User ID:  {0} ", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Qualification links are removed and logged before the employee row. The link deletion is
    ''' logged even when it removed nothing, and it is not undone if the employee delete then
    ''' matches no row. EmployeeeId must hold the employee's _ID, which is also the EmployeeID used
    ''' in EmployeeQualXRef. The employee's deletion is logged under its TagID for the sync.
    ''' </summary>
    Public Function DeleteEmployeeById(ByVal EmployeeeId As String) As Boolean
        Dim SqlStr As String
        Try
            ' The TagID is read before the delete because the row is gone afterwards. It is used
            ' only when the delete matched one row, so the value exists at that point.
            Dim TagID As Object = DA.ExecuteScalar("Select TagID From Employees Where _ID = @p0", EmployeeeId)
            DA.ExecuteNonQuery("Delete from EmployeeQualXRef Where EmployeeID = '" + EscapeSqlValue(EmployeeeId) + "'")

            AddToDeletedMobilyTable("EmployeeQualXRef", EmployeeeId)

            SqlStr = String.Format("DELETE FROM Employees WHERE _ID = '{0}'", EscapeSqlValue(EmployeeeId))
            If DA.ExecuteNonQuery(SqlStr) = 1 Then
                AddToDeletedMobilyTable("Employees", TagID)
                Return True
            End If
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.DeleteEmployeeById: {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' AssetQualXRef rows go first and are logged even when none existed. True only when exactly
    ''' one asset row was removed and its deletion was logged, under its TagID for the sync.
    ''' </summary>
    Public Function DeleteAssetByID(ByVal AssetID As Integer) As Boolean
        Try
            ' The tag is read first for the same reason as in DeleteEmployeeById. AssetID is an
            ' Integer and is joined into the statements without quotes.
            Dim TagID As Object = DA.ExecuteScalar("Select TagID From Assets Where _ID = @p0", AssetID)
            DA.ExecuteNonQuery("Delete from AssetQualXRef where assetid = " & AssetID)
            AddToDeletedMobilyTable("AssetQualXRef", AssetID)
            If DA.ExecuteNonQuery("Delete from Assets Where _ID = " & AssetID) = 1 Then
                If AddToDeletedMobilyTable("Assets", TagID) Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.DeleteAssetById: {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

#End Region

#Region "Insert Into Database Tables"

    ''' <summary>
    ''' UseDates is written as an unquoted number. True only when exactly one row was inserted.
    ''' </summary>
    Public Function InsertAssetType(ByVal AssetType As String, ByVal UseDates As Integer) As Boolean
        Dim SQLstr As String = ""
        Try
            SQLstr = "Insert Into AssetTypes (AssetDescription, UseDates) Values ('" + EscapeSqlValue(AssetType) + "', " + UseDates.ToString + ")"
            Return DA.ExecuteNonQuery(SQLstr) = 1
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Globals: Exception in DBManager.Insert AssetType: {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the largest _ID in Employees. The result is converted from the Object returned by
    ''' the scalar query to Integer on return.
    ''' </summary>
    Public Function GetLastEmployeeIDAdded() As Integer
        Try
            Return DA.executeScalar("Select Max(_ID) from Employees")
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting last employee ID:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the largest _ID in Assets in the same way as GetLastEmployeeIDAdded.
    ''' </summary>
    Public Function GetLastAssetIDAdded() As Integer
        Try
            Return DA.executeScalar("Select Max(_ID) from Assets")
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting last Asset ID:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Assets are matched to the employee through CurrentUserID = DB_ID, so only assets whose
    ''' CurrentUserID holds that employee's row number are returned.
    ''' </summary>
    Public Function GetAllAssetsForEmployee(ByVal Emprec As EmployeeRecord) As List(Of AssetRecord)
        Dim AssList As New List(Of AssetRecord)
        Try
            Me.oDS = DA.ExecuteQuery("Select * from assets where CurrentUserID = " & Emprec.DB_ID)
            For Each dr As DataRow In Me.oDS.Tables(0).Rows
                AssList.Add(New AssetRecord(dr))
            Next

            Return AssList
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting all assets for employee:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        Finally
            GetAllAssetsForEmployee = AssList
        End Try
    End Function

#Region "Employee Qualifications"

    ''' <summary>
    ''' The INNER JOIN keeps only links whose QualID exists in Qualifications, so a link to a
    ''' deleted definition is not returned. QualDescription comes from the joined table.
    ''' </summary>
    Public Function GetAllEmployeeQualifications(ByVal employeeID As Integer) As List(Of UserQualification)
        Dim SQLStr As String = ""
        Dim QualificationsList As New List(Of UserQualification)
        Try
            SQLStr = "SELECT EmployeeQualXREF.QualID, EmployeeQualXREF.DateQualified, EmployeeQualXREF.ExpirationDate, EmployeeQualXREF.SerialNumber, Qualifications.QualDescription, EmployeeQualXREF.EmployeeID " +
                     "FROM EmployeeQualXREF INNER JOIN Qualifications ON EmployeeQualXREF.QualID = Qualifications.QualID WHERE(EmployeeQualXREF.EmployeeID = " & employeeID & ")"


            oDS = DA.ExecuteQuery(SQLStr)

            For Each dr As DataRow In oDS.Tables(0).Rows
                QualificationsList.Add(New UserQualification(dr))
            Next
            Return QualificationsList
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting employee qualifications:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Every row of Qualifications becomes a QualificationDefinition, in the order the server
    ''' returns them.
    ''' </summary>
    Public Function GetAllQualificationDefinitions() As List(Of QualificationDefinition)
        Dim QualificationsList As New List(Of QualificationDefinition)

        Try
            oDS = DA.ExecuteQuery("Select * from Qualifications")
            For Each dr As DataRow In oDS.Tables(0).Rows
                QualificationsList.Add(New QualificationDefinition(dr))
            Next
            Return QualificationsList

        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting list of qualifications:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function

#End Region

#Region "Asset Qualifications"

    Public Function SaveAssetQualifications(ByVal AssetID As Integer, ByVal Qual As AssetQualification) As Boolean

        Dim SQLstr As String

        Try
            ' Returns False without writing anything when no asset has this _ID. A link the asset
            ' already holds is kept as it is, so saving the asset again leaves one row.
            If AssetExists(AssetID) Then
                If CInt(DA.ExecuteScalar("Select Count(*) From AssetQualXRef Where AssetID = @p0 And QualID = @p1", AssetID, CInt(Qual.QualID))) > 0 Then Return True
                ' The asset number goes in unquoted and QualID goes in as quoted text, which the
                ' server converts to the column's type.
                SQLstr = "Insert Into AssetQualXRef (AssetID, QualID) Values (" & AssetID & ", '" + EscapeSqlValue(Qual.QualID) + "')"
                If DA.ExecuteNonQuery(SQLstr) = 1 Then
                    Return True
                End If
            End If

            Return False

        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error saving qualifications for asset:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Every item is tried even after a failure. The result is False if any save failed, and an
    ''' empty list gives True.
    ''' </summary>
    Public Function SaveAssetQualifications(ByVal AssetID As Integer, ByVal QualList As List(Of AssetQualification)) As Boolean

        Dim retval As Boolean = True  ' Assume success at first.
        Try
            For Each au In QualList
                If Not SaveAssetQualifications(AssetID, au) Then
                    retval = False
                End If
            Next
            Return retval
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error saving qualifications for asset:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Both values are joined into the SQL as they are, so they must be numbers for the query to be
    ''' valid.
    ''' </summary>
    Public Function EmployeeQualificationExists(ByVal QualID As Object, ByVal UserID As Object) As Boolean
        Dim SqlStr As String = ""
        Try
            SqlStr = "Select * from EmployeeQualXRef where qualID = " & QualID & " AND EmployeeID = " & UserID
            Me.oDS = DA.ExecuteQuery(SqlStr)
            If Me.oDS.Tables(0).Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error in UserQualificationExists:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' ToShortDateString followed by CDate drops the time of day from both dates, so a
    ''' qualification saved at 14:30 is stored at midnight. Every item is tried, and the result is
    ''' False if any failed.
    ''' </summary>
    Public Function SaveEmployeeQualifications(ByVal EmpRec As EmployeeRecord, ByVal QualList As List(Of UserQualification)) As Boolean

        Dim retval As Boolean = True  ' Assume success at first.
        Try

            For Each qual In QualList
                If Not SaveEmployeeQualification(EmpRec.DB_ID, qual.QualID, CDate(qual.DateQualified.ToShortDateString), CDate(qual.ExpirationDate.ToShortDateString), qual.SerialNumber) Then
                    retval = False
                End If
            Next
            Return retval
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error Saving Employee Qualifications:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Updates the link when this employee already has this qualification and inserts one
    ''' otherwise, so the pair is never added twice by this method. The dates go in through Visual
    ''' Basic's own Date-to-text conversion, and True means exactly one row was affected.
    ''' </summary>
    Public Function SaveEmployeeQualification(ByVal EmpID As Integer, ByVal QualID As Integer, ByVal DateQualified As DateTime, ByVal ExpirationDate As DateTime, ByVal SerialNumber As String) As Boolean
        Dim sqlstr As String
        Try
            If EmployeeQualificationExists(QualID, EmpID) Then
                'Update
                sqlstr = "Update EmployeeQualXRef SET DateQualified = '" & DateQualified & "', ExpirationDate = '" & ExpirationDate & "', SerialNumber = '" + EscapeSqlValue(SerialNumber) + "' WHERE EmployeeID = " +
                            EmpID.ToString + " AND QualID = " + QualID.ToString
            Else
                sqlstr = "Insert Into EmployeeQualXRef(EmployeeID, QualID, DateQualified, ExpirationDate, SerialNumber) Values (" & EmpID & ", " & QualID & ", '" & DateQualified & "', '" & ExpirationDate & "', '" + EscapeSqlValue(SerialNumber) + "')"

            End If
            Return DA.ExecuteNonQuery(sqlstr) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error saving employee Qualification:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' The pair is matched on QualID and on the qualification's UserID used as EmployeeID. True
    ''' only when exactly one link was removed.
    ''' </summary>
    Public Function RemoveEmployeeQualification(ByVal uQual As UserQualification) As Boolean
        Dim sqlStr As String = "Delete from EmployeeQualXRef where QualID = " & uQual.QualID & " AND EmployeeID = " & uQual.UserID
        Try
            Return DA.ExecuteNonQuery(sqlStr) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error removing employee qualification:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Only the description is inserted. Nothing here stops two definitions with the same text.
    ''' </summary>
    Public Function SaveQualificationDefinition(ByVal QualDef As QualificationDefinition) As Boolean
        Dim SqlStr As String = ""
        Try
            SqlStr = "Insert Into Qualifications (QualDescription) Values ('" + EscapeSqlValue(QualDef.Description) + "')"
            Return DA.ExecuteNonQuery(SqlStr) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error saving qualification definition:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' True only when exactly one definition row was deleted.
    ''' </summary>
    Public Function RemoveQualificationDefinition(ByVal QualDef As QualificationDefinition) As Boolean
        Dim SqlStr As String = "Delete from Qualifications Where QualID = " + QualDef.QualID.ToString
        Try
            Return DA.ExecuteNonQuery(SqlStr) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error deleting qualification definition:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Every link row for the asset becomes an AssetQualification. An asset with no links gives an
    ''' empty list, not Nothing.
    ''' </summary>
    Public Function GetAssetQualifications(ByVal AssetID As Integer) As List(Of AssetQualification)
        Dim QualificationsList As New List(Of AssetQualification)

        Try
            Me.oDS = Me.DA.ExecuteQuery("Select * from AssetQualXRef Where AssetID = " + AssetID.ToString)
            For Each dr As DataRow In Me.oDS.Tables(0).Rows
                QualificationsList.Add(New AssetQualification(dr))
            Next
            Return QualificationsList

        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting asset qualifications:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' The first decisive test ends the check. If no asset qualification matches any of the
    ''' employee's, the result is False and Reason keeps whatever the caller passed in. The lists
    ''' loaded here are stored on the records, so later calls reuse them until the caller clears
    ''' them.
    ''' </summary>
    Public Function EmployeeQualifiedForAsset(ByVal EmpRec As EmployeeRecord, ByVal AssRec As AssetRecord, ByRef Reason As String) As Boolean
        Dim SQLStr As String = ""
        Try
            'Exception for Radios.  Always eturn true
            If AssRec.Type.ToUpper.Contains("RADIO") Then Return True

            ' Only get qualifications from the database if they aren't initialized yet.

            If EmpRec.Qualifications Is Nothing Then EmpRec.Qualifications = GetAllEmployeeQualifications(EmpRec.DB_ID)
            ' GetAssetQualifications always returns a list or throws, so after this line
            ' AssRec.Qualifications is never Nothing.
            If AssRec.Qualifications Is Nothing Then AssRec.Qualifications = GetAssetQualifications(AssRec.AssetID)

            ' No qualifications required for this asset
            If AssRec.Qualifications IsNot Nothing AndAlso AssRec.Qualifications.Count = 0 Then Return True

            If AssRec.Qualifications.Count > 0 Then
                If EmpRec.Qualifications Is Nothing Then
                    Reason = "Employee has no qualifications"
                    Return False
                End If
                If EmpRec.Qualifications.Count = 0 Then
                    Reason = "Employee has no qualifications"
                    Return False
                End If
            End If

            ' Employees with the "Firearms Instructor" qualification are always qualified for every gun
            For Each q In EmpRec.Qualifications
                ' The first Firearms Instructor qualification found decides the outcome for any
                ' asset. It is valid while ExpirationDate is at least the current time, and
                ' otherwise the result is False even if another qualification would match.
                If q.QualDescription.ToUpper = "FIREARMS INSTRUCTOR" Then
                    If q.ExpirationDate >= Now() Then
                        Return True
                    Else
                        Reason = "Fireams Instructor qualification is expired"
                        Return False
                    End If
                End If
            Next

            For Each Aq As AssetQualification In AssRec.Qualifications
                For Each uq As UserQualification In EmpRec.Qualifications
                    If uq.QualID = Aq.QualID Then
                        ' Example: a qualification expiring in 20 days is still valid and is
                        ' earlier than Now plus 35 days, so the result is True with the caution in
                        ' Reason. One expiring in 40 days gives True and leaves Reason as it was.
                        If uq.ExpirationDate > Now() Then
                            If uq.ExpirationDate < Now.AddDays(35) Then
                                Reason = "Caution:  Officer is within 5 week grace period for task certification.  Notify Supervisor and Training."
                            End If
                            Return True
                        Else
                            ' Qualification is expired
                            Reason = "Qualification expired on " + uq.ExpirationDate.ToShortDateString
                            Return False
                        End If
                    End If
                Next
            Next

            Return False


        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error checking if if employee is qualified for asset:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function
#End Region

#End Region

#Region "Manage Asset Types Section"

    ''' <summary>
    ''' The type is matched on its description text. True only when exactly one row was removed.
    ''' </summary>
    Public Function DeleteAssetType(ByVal AssType As String) As Boolean
        Try
            Return DA.ExecuteNonQuery("Delete from AssetTypes where AssetDescription = '" + EscapeSqlValue(AssType) + "'") = 1
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Critical, "Exception in DBManager.DeleteAssettype: {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Builds a SQL Server authentication string from the four values exactly as given, without
    ''' quoting or escaping them.
    ''' </summary>
    Public Function CreateConnectionString(ByVal ServerName As String, ByVal DB As String, ByVal UID As String, ByVal PW As String) As String
        Return "Data Source=" + ServerName + ";Initial Catalog=" + DB + ";Persist Security Info=True;User ID=" + UID + ";Password=" + PW
    End Function


    ''' <summary>
    ''' The result includes the quotes. In .NET custom formats, "/" becomes the current culture's
    ''' date separator, and "yyy" prints the year with at least three digits, so a four-digit year
    ''' appears in full.
    ''' </summary>
    Public Function DateToInsertValue(ByVal DateVal As Date, Optional ByVal DateFmt As String = "MM/dd/yyy HH:mm:ss") As String
        Return "'" + DateVal.ToString(DateFmt) + "'"
    End Function

    ''' <summary>
    ''' The value is cut to MaxLength before quotes are doubled, so the stored text fits the limit.
    ''' For example, O'Brien with MaxLength 3 becomes O'B and is returned as 'O''B'. A Nothing value
    ''' gives '' when AllowNulls is True and the unquoted NULL when it is False.
    ''' </summary>
    Public Function StringToInsertValue(ByVal StrVal As String, ByVal MaxLength As Integer, ByVal AllowNulls As Boolean) As String
        Dim RetVal As String = "''"

        Try
            If Not StrVal Is Nothing Then
                If StrVal.Length > MaxLength Then
                    StrVal = StrVal.Substring(0, MaxLength)
                End If
                RetVal = "'" + EscapeSqlValue(StrVal) + "'"
            Else
                If AllowNulls Then
                    RetVal = "''"
                Else
                    RetVal = "NULL"
                End If
            End If
            Return RetVal
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Doubling each single quote keeps the value inside a quoted SQL literal, so O'Brien becomes
    ''' O''Brien. Nothing is returned as Nothing, which string concatenation treats as empty.
    ''' </summary>
    Private Function EscapeSqlValue(ByVal Value As String) As String
        If Value Is Nothing Then Return Nothing
        Return Value.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Returns the LocationName of each row, in the order the server returns them.
    ''' </summary>
    Public Function GetAllLocations() As List(Of String)

        Dim SQLStr As String = "Select * from Locations"
        Dim LocationsList As New List(Of String)
        Try

            Me.oDS = Me.DA.ExecuteQuery(SQLStr)
            If Me.oDS.Tables(0).Rows IsNot Nothing Then
                For Each dr As DataRow In Me.oDS.Tables(0).Rows
                    LocationsList.Add(dr("LocationName").ToString)
                Next
            End If
            Return LocationsList

        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error getting all locations:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function

    ''' <summary>
    ''' Writes one row holding the name. True only when exactly one row was inserted.
    ''' </summary>
    Public Function InsertLocation(ByVal Loc As String) As Boolean
        Dim SqlStr As String = ""
        Try
            SqlStr = "Insert Into Locations (Locationname) Values ('" + EscapeSqlValue(Loc) + "')"
            Return Me.DA.ExecuteNonQuery(SqlStr) = 1
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error Inserting location:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function

    ''' <summary>
    ''' Every row with this name is deleted, and True means at least one was removed.
    ''' </summary>
    Public Function RemoveLocation(ByVal Loc As String) As Boolean
        Try
            Return DA.ExecuteNonQuery("Delete from Locations Where LocationName = '" + EscapeSqlValue(Loc) + "'") > 0
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error Removing location:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes one whole calendar day of log rows. ToShortDateString drops the time, so a pDate1 of
    ''' 15:00 still starts the range at that day's midnight and ends it at the next day's midnight.
    ''' Returns the number of rows removed.
    ''' </summary>
    Public Function RemoveActionLog(ByVal pDate1 As Date) As Integer
        Dim nRecords As Integer = 0
        Dim pdate2 As Date
        Try
            pdate2 = pDate1.AddDays(1)
            nRecords = DA.ExecuteNonQuery("Delete from ActionLog where TimeStamp >= '" + pDate1.ToShortDateString + "' and TimeStamp < '" + pdate2.ToShortDateString + "'")
        Catch ex As Exception
            Logger.LogMsgUncond(Logger.LogLevel.Error, "Error Removing ActionLogs:  {0}", getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return nRecords
    End Function

#Region "Reports"

#Region "Assets Checked out over X amount of time days"

    Public Function GetOverDueCheckOuts() As List(Of AssetRecord)
        Dim SQLStr As String = ""

        Try
            SQLStr = "Select * from Assets Where DateOut"

        Catch ex As Exception
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try

    End Function


#End Region

    ''' <summary>
    ''' TimeStamp is the current time written by Now.ToString, the column that RemoveActionLog later
    ''' filters by day. True only when exactly one row was inserted.
    ''' </summary>
    Public Function InsertActionLog(ByVal UserID As String, ByVal AssetID As String, ByVal Action As String) As Boolean
        Dim SQL As String = ""
        Dim RetVal As Boolean
        Try
            SQL = "Insert Into ActionLog (TimeStamp, UserID, AssetID, Action) Values ('" + Now.ToString + "', '" + EscapeSqlValue(UserID) + "', '" + EscapeSqlValue(AssetID) + "', '" + EscapeSqlValue(Action) + "')"
            RetVal = DA.ExecuteNonQuery(SQL) = 1
        Catch ex As Exception
            Logger.LogMsg(Logger.LogLevel.Error, "Error inserting Action Log:  " + getFullErrorMessage(ex))
            Throw New Exception("Error in " + New System.Diagnostics.StackFrame().GetMethod().Name + "().", ex)
        End Try
        Return RetVal
    End Function

#End Region

End Class
