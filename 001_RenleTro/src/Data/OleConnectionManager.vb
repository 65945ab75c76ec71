' Wraps a single OLE DB connection for subclasses: it opens and closes the connection, runs SQL
' text as readers, row-count statements or single-value lookups, and builds SQL literal text from
' .NET values. The write and single-value calls are serialized on mLockObject, retry once after a
' short random pause when IsDeadlockError finds native error 1205, and report failures through
' LogException instead of throwing, returning -1, Nothing or 0. OpenDatabase must succeed before
' any execute method is called, because those use mOleConnection directly. The shared helpers
' quote and escape values for SQL text and read DBNull-aware values back from readers.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Convert
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlServerCe
Imports System.Globalization

Imports System.Threading
Imports RenleTro.Logger

Namespace Data
    Public MustInherit Class OleConnectionManager

        ''' <summary>
        ''' Default pattern for the DateTime AsValueString overload: four-digit year, month and day,
        ''' a literal T, then 24-hour time with milliseconds.
        ''' </summary>
        Public Const FULL_DATETIME_FORMAT As String = "yyyy-MM-ddTHH:mm:ss.fff"

        ''' <summary>
        ''' Per-instance lock, visible to subclasses, that stops the ExecuteNonQuery overloads and
        ''' ExecuteSingleItemQuery from using the connection at the same time.
        ''' </summary>
        Protected mLockObject As Object = New Object
        ''' <summary>
        ''' The one live connection: Nothing before OpenDatabase, after CloseDatabase, or after a
        ''' failed open.
        ''' </summary>
        Protected mOleConnection As OleDbConnection

        ''' <summary>
        ''' True only when a connection object exists and reports Open; a connection that is still
        ''' held but closed reads False.
        ''' </summary>
        Public ReadOnly Property IsOpen As Boolean
            Get
                If mOleConnection Is Nothing OrElse _
                   Not mOleConnection.State = ConnectionState.Open Then
                    Return False
                End If
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Any previous connection is closed first, so a second call replaces it. A failure is
        ''' logged rather than thrown and leaves the field Nothing, so callers should check IsOpen
        ''' afterwards.
        ''' </summary>
        Public Sub OpenDatabase(ByVal ConnectionString As String, _
                                Optional ByVal ConnnectionTimeout As Integer = 5)

            If mOleConnection IsNot Nothing Then
                mOleConnection.Close()
                mOleConnection = Nothing
            End If

            Try
                mOleConnection = New OleDbConnection(ConnectionString)

                mOleConnection.Open()
            Catch ex As Exception
                mOleConnection = Nothing
                LogException(ex, Nothing)
            End Try

        End Sub

        Public Sub CloseDatabase()

            If mOleConnection IsNot Nothing Then
                mOleConnection.Close()
                mOleConnection = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Runs outside mLockObject and without a try/catch, so errors reach the caller, and the
        ''' caller owns the returned reader and must close it.
        ''' </summary>
        Public Function ExecuteQuery(ByVal CmdText As String) As OleDbDataReader

            Dim OleCmd As OleDbCommand = mOleConnection.CreateCommand()
            OleCmd.CommandText = CmdText

            Return OleCmd.ExecuteReader()

        End Function

        ''' <summary>
        ''' Returns the affected row count, or -1 when the statement fails; errors are logged, not
        ''' thrown.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal CmdText As String) _
                       As Integer

            Dim iRows As Integer = -1

            SyncLock mLockObject

                Dim bRetry As Boolean = False
                Dim RetryCnt As Integer = 0

                ' At most two attempts: RetryCnt is 1 on the first try, so error 1205 then sleeps
                ' 200 to 499 ms and retries; on the second try RetryCnt is 2, so the error is
                ' logged and the loop ends.
                Do
                    bRetry = False

                    Try
                        RetryCnt += 1

                        Dim OleCmd As OleDbCommand = mOleConnection.CreateCommand()
                        OleCmd.CommandText = CmdText

                        iRows = OleCmd.ExecuteNonQuery
                    Catch OleEx As OleDbException
                        If IsDeadlockError(OleEx) And RetryCnt < 2 Then
                            Thread.Sleep(New Random().Next(200, 500))
                            bRetry = True
                        Else
                            LogException(OleEx, CmdText)
                        End If
                    Catch Ex As Exception
                        LogException(Ex, CmdText)
                    End Try

                Loop While (bRetry)

            End SyncLock

            Return iRows

        End Function

        ''' <summary>
        ''' Same retry and logging as the text-only overload, but it runs the caller's command, so
        ''' parameters already set on it are kept; its CommandText is overwritten with CmdText, and
        ''' the command is not disposed here.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal SqlCmd As OleDbCommand, _
                                        ByVal CmdText As String) _
                       As Integer

            Dim iRows As Integer = -1

            SyncLock mLockObject

                Dim bRetry As Boolean = False
                Dim RetryCnt As Integer = 0

                Do
                    bRetry = False

                    Try
                        RetryCnt += 1

                        SqlCmd.CommandText = CmdText

                        iRows = SqlCmd.ExecuteNonQuery
                    Catch OleEx As OleDbException
                        If IsDeadlockError(OleEx) And RetryCnt < 2 Then
                            Thread.Sleep(New Random().Next(200, 500))
                            bRetry = True
                        Else
                            LogException(OleEx, CmdText)
                        End If
                    Catch Ex As Exception
                        LogException(Ex, CmdText)
                    End Try

                Loop While (bRetry)

            End SyncLock

            Return iRows

        End Function

        ''' <summary>
        ''' Returns column 0 of the first row, or Nothing when there is no row or any step fails; a
        ''' database NULL comes back as DBNull.Value, not Nothing.
        ''' </summary>
        Public Function ExecuteSingleItemQuery(ByVal CmdText As String) As Object

            Dim ItemValue As Object = Nothing

            SyncLock mLockObject

                Try
                    Dim OleCmd As OleDbCommand = mOleConnection.CreateCommand()
                    OleCmd.CommandText = CmdText

                    Dim OleReader As OleDbDataReader = OleCmd.ExecuteReader()

                    Try
                        If OleReader.Read() Then

                            Try
                                ItemValue = OleReader(0)
                            Catch ex As Exception
                                ItemValue = Nothing
                                LogException(ex, CmdText)
                            End Try

                        End If
                    Catch ex As Exception
                        LogException(ex, CmdText)
                    Finally
                        ' Closing in Finally releases the reader even when Read or the column
                        ' access throws.
                        OleReader.Close()
                    End Try

                Catch ex As Exception
                    LogException(ex, CmdText)
                End Try

            End SyncLock

            Return ItemValue

        End Function

        ''' <summary>
        ''' Turns the single value into an Integer, with 0 as the fallback: 42 gives 42, no row
        ''' gives Nothing and so 0, and DBNull or text such as "abc" makes CInt throw, which is
        ''' caught and also gives 0.
        ''' </summary>
        Public Function ExecuteCountQuery(ByVal CmdText As String) As Integer

            Dim iCount As Integer = 0

            Try
                Dim CountObj As Object = ExecuteSingleItemQuery(CmdText)

                If CountObj IsNot Nothing Then
                    Try
                        iCount = CInt(CountObj)
                    Catch ex As Exception
                        iCount = 0
                    End Try
                Else
                    iCount = 0
                End If
            Catch ex As Exception
                LogException(ex, CmdText)
            End Try

            Return iCount

        End Function

        ''' <summary>
        ''' Cuts the value to MaxLength characters before doubling its quotes, so the literal can be
        ''' longer than MaxLength: "O'Brien" with MaxLength 4 becomes 'O''Br'. Nothing becomes NULL
        ''' when AllowNulls is set and an empty literal otherwise.
        ''' </summary>
        Public Shared Function AsValueString(ByVal StrVal As String, _
                                             ByVal MaxLength As Integer, _
                                             ByVal AllowNulls As Boolean) As String

            Dim sVal As String = "''"

            If StrVal IsNot Nothing Then

                If StrVal.Length > MaxLength Then StrVal = StrVal.Substring(0, MaxLength)

                sVal = "'" & StrVal.Replace("'", "''") & "'"

            Else

                If AllowNulls Then
                    sVal = "NULL"
                Else
                    sVal = "''"
                End If

            End If

            Return sVal

        End Function

        Public Shared Function AsValueString(ByVal CharVal As Char, _
                                             ByVal AllowNulls As Boolean) _
                               As String

            Dim sVal As String = "''"

            ' Char.MinValue is treated as no value and takes the NULL or empty-literal path; a
            ' single-quote character becomes ''''.
            If CharVal > Char.MinValue Then

                sVal = "'" & CStr(CharVal).Replace("'", "''") & "'"

            Else

                If AllowNulls Then
                    sVal = "NULL"
                Else
                    sVal = "''"
                End If

            End If

            Return sVal

        End Function

        Public Shared Function AsValueString(ByVal BoolVal As Boolean) _
                               As String

            ' IIf returns Object, so the Integer 1 or 0 is converted to the text "1" or "0".
            Return IIf(BoolVal, 1, 0)

        End Function

        Public Shared Function AsValueString(ByVal IntVal As Int32) As String
            Return IntVal.ToString
        End Function

        Public Shared Function AsValueString(ByVal DblVal As Double) _
                               As String
            ' The invariant culture keeps a period as the decimal separator, so 1.5 stays 1.5 and
            ' does not become 1,5 under cultures that use a comma.
            Return DblVal.ToString(CultureInfo.InvariantCulture)
        End Function

        Public Shared Function AsValueString(ByVal LongVal As Int64) _
                               As String
            Return LongVal.ToString
        End Function

        Public Shared Function AsValueString(ByVal UIntVal As UInt32) _
                               As String

            Return UIntVal.ToString
        End Function

        Public Shared Function AsValueString(ByVal ULongVal As UInt64) _
                               As String
            Return ULongVal.ToString
        End Function

        Public Shared Function AsValueString(ByVal DateTimeVal As DateTime, _
                                             Optional ByVal DateFmt As String = FULL_DATETIME_FORMAT) _
                               As String
            ' The date is always quoted; there is no NULL path, so even the default DateTime
            ' becomes a quoted literal.
            Return "'" & DateTimeVal.ToString(DateFmt) & "'"
        End Function

        ''' <summary>
        ''' Returns NULLValue for DBNull; any other value goes through CType, which throws if it
        ''' cannot convert.
        ''' </summary>
        Public Shared Function GetStringValue(ByVal Item As Object, _
                                              ByVal NULLValue As String) _
                               As String
            If Convert.IsDBNull(Item) Then
                Return NULLValue
            End If
            Return CType(Item, String)
        End Function

        Public Shared Function GetIntegerValue(ByVal Item As Object, _
                                               ByVal NULLValue As Integer) _
                               As Integer
            If Convert.IsDBNull(Item) Then
                Return NULLValue
            End If
            Return CType(Item, Integer)
        End Function

        ''' <summary>
        ''' Checks every error in the collection, so 1205 matches even when it is not the first
        ''' error reported.
        ''' </summary>
        Private Shared Function IsDeadlockError(ByVal OleEx As OleDbException) As Boolean
            For Each OleErr As OleDbError In OleEx.Errors
                If OleErr.NativeError = 1205 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' For an OleDbException, it logs the error count, then one line per error indexed from 0,
        ''' then the command text when one is given; any other exception is logged with the current
        ''' thread's name and the exception itself.
        ''' </summary>
        Public Sub LogException(ByVal Ex As Exception, ByVal CmdText As String)

            If TypeOf Ex Is OleDbException Then
                Dim OleEx As OleDbException = CType(Ex, OleDbException)

                AppLogger.LogMsg(LogLevel.Exceptions, _
                                 "OleConnectionManager: OleDbException: Count={0}", _
                                 OleEx.Errors.Count)
                Dim iErr As Integer = 0
                For Each OleErr As OleDbError In OleEx.Errors
                    AppLogger.LogMsg(LogLevel.Exceptions, _
                                     "OleConnectionManager: OleDbException: {0}, SQLState={1}, Source={2}, NativeError={3}, Message={4}", _
                                     iErr, OleErr.SQLState, OleErr.Source, OleErr.NativeError, OleErr.Message)
                    iErr += 1
                Next

                If CmdText IsNot Nothing Then

                    AppLogger.LogMsg(LogLevel.Exceptions, _
                                     "OleConnectionManager: OleDbException: SQL Command = '{0}'", _
                                     CmdText)

                End If
            Else

                AppLogger.LogMsg(LogLevel.Exceptions, _
                                 "OleConnectionManager: Exception: {0}, {1}", _
                                 Thread.CurrentThread.Name, Ex)

            End If

        End Sub

    End Class

End Namespace
