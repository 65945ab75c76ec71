' Wraps a single SQL Server Compact connection for subclasses, with the same open, close and
' execute flow as the OLE DB manager: non-query and single-value calls are serialized on
' mLockObject, a native error 1205 gets one retry after a random pause, and failures are logged
' instead of thrown, giving -1, Nothing or 0. Count queries go through ExecuteSingleIntegerQuery,
' which converts ExecuteSingleItemQuery's result. Shared helpers build SQL literal text, including
' an optional NULL for dates, and read DBNull-aware string, integer, double, date and boolean
' values back from readers. Any execute call needs a successful OpenDatabase first.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Convert
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Threading
Imports RenleTro.Logger

Namespace Data
	Public MustInherit Class SqlCeConnectionManager

        ''' <summary>
        ''' Default pattern for the DateTime AsValueString overload: year-month-day, a literal T,
        ''' and 24-hour time with milliseconds.
        ''' </summary>
        Public Const FULL_DATETIME_FORMAT As String = "yyyy-MM-ddTHH:mm:ss.fff"

        ''' <summary>
        ''' Lock shared with subclasses; only the ExecuteNonQuery overloads and
        ''' ExecuteSingleItemQuery take it.
        ''' </summary>
        Protected mLockObject As Object = New Object
        ''' <summary>
        ''' Nothing until OpenDatabase succeeds, and set back to Nothing by CloseDatabase or a
        ''' failed open.
        ''' </summary>
        Protected mSqlConnection As SqlCeConnection

        ''' <summary>
        ''' False when no connection is held or its state is anything other than Open.
        ''' </summary>
        Public ReadOnly Property IsOpen As Boolean
            Get
                If mSqlConnection Is Nothing OrElse _
                   Not mSqlConnection.State = ConnectionState.Open Then
                    Return False
                End If
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Closes any existing connection before creating the new one; an open failure is logged,
        ''' not thrown, and leaves IsOpen False.
        ''' </summary>
        Public Sub OpenDatabase(ByVal ConnectionString As String)

            If mSqlConnection IsNot Nothing Then
                mSqlConnection.Close()
                mSqlConnection = Nothing
            End If

            Try
                mSqlConnection = New SqlCeConnection(ConnectionString)

                mSqlConnection.Open()
            Catch ex As Exception
                mSqlConnection = Nothing
                LogException(ex, Nothing)
            End Try

        End Sub

        Public Sub CloseDatabase()

            If mSqlConnection IsNot Nothing Then
                mSqlConnection.Close()
                mSqlConnection = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Takes no lock and catches nothing, so exceptions reach the caller, who must also close
        ''' the returned reader.
        ''' </summary>
        Public Function ExecuteQuery(ByVal CmdText As String) As SqlCeDataReader

            Dim SqlCmd As SqlCeCommand = mSqlConnection.CreateCommand()
            SqlCmd.CommandText = CmdText

            Return SqlCmd.ExecuteReader()

        End Function

        ''' <summary>
        ''' Returns rows affected, or -1 if every attempt fails.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal CmdText As String) _
                       As Integer

            Dim iRows As Integer = -1

            SyncLock mLockObject

                Dim bRetry As Boolean = False
                Dim RetryCnt As Integer = 0

                Do
                    bRetry = False

                    Try
                        RetryCnt += 1

                        ' Using disposes each attempt's command, so a retry builds a fresh
                        ' command.
                        Using SqlCmd As SqlCeCommand = mSqlConnection.CreateCommand()
                            SqlCmd.CommandText = CmdText

                            iRows = SqlCmd.ExecuteNonQuery
                        End Using
                    Catch SqlEx As SqlCeException
                        ' Only the exception's own NativeError is checked. RetryCnt is 1 on the
                        ' first failure, so 1205 sleeps 200 to 499 ms and loops once; a second
                        ' 1205 is logged.
                        If SqlEx.NativeError = 1205 And RetryCnt < 2 Then
                            Thread.Sleep(New Random().Next(200, 500))
                            bRetry = True
                        Else
                            LogException(SqlEx, CmdText)
                        End If
                    Catch Ex As Exception
                        LogException(Ex, CmdText)
                    End Try

                Loop While (bRetry)

            End SyncLock

            Return iRows

        End Function

        ''' <summary>
        ''' Runs a command the caller built and still owns, which keeps any parameters on it;
        ''' CommandText is replaced with CmdText, and the same command object is reused on a retry.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal SqlCmd As SqlCeCommand, _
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
                    Catch SqlEx As SqlCeException
                        If SqlEx.NativeError = 1205 And RetryCnt < 2 Then
                            Thread.Sleep(New Random().Next(200, 500))
                            bRetry = True
                        Else
                            LogException(SqlEx, CmdText)
                        End If
                    Catch Ex As Exception
                        LogException(Ex, CmdText)
                    End Try

                Loop While (bRetry)

            End SyncLock

            Return iRows

        End Function

        ''' <summary>
        ''' Yields the first column of the first row. No row or any error gives Nothing, while a
        ''' stored NULL gives DBNull.Value.
        ''' </summary>
        Public Function ExecuteSingleItemQuery(ByVal CmdText As String) As Object

            Dim ItemValue As Object = Nothing

            SyncLock mLockObject

                Try
                    Dim SqlCmd As SqlCeCommand = mSqlConnection.CreateCommand()
                    SqlCmd.CommandText = CmdText

                    Dim SqlReader As SqlCeDataReader = SqlCmd.ExecuteReader()

                    Try
                        If SqlReader.Read() Then

                            Try
                                ItemValue = SqlReader(0)
                            Catch ex As Exception
                                ItemValue = Nothing
                                LogException(ex, CmdText)
                            End Try

                        End If
                    Catch ex As Exception
                        LogException(ex, CmdText)
                    Finally
                        ' Finally closes the reader whether or not Read or the indexer throws.
                        SqlReader.Close()
                    End Try

                Catch ex As Exception
                    LogException(ex, CmdText)
                End Try

            End SyncLock

            Return ItemValue

        End Function

        ''' <summary>
        ''' Kept as a separately named entry point for count queries; it returns exactly what
        ''' ExecuteSingleIntegerQuery returns.
        ''' </summary>
        Public Function ExecuteCountQuery(ByVal CmdText As String) As Integer

            Return ExecuteSingleIntegerQuery(CmdText)

        End Function

        ''' <summary>
        ''' Maps the single value to an Integer: 7 gives 7, Nothing from an empty result gives 0,
        ''' and DBNull or non-numeric text makes CInt throw, which is caught and gives 0.
        ''' </summary>
        Public Function ExecuteSingleIntegerQuery(ByVal CmdText As String) _
                         As Integer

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
        ''' Trims to MaxLength first and doubles quotes afterwards, so "it's" with MaxLength 3
        ''' becomes 'it''', and the escaped text can exceed MaxLength. Nothing gives NULL or ''
        ''' depending on AllowNulls.
        ''' </summary>
        Public Shared Function AsValueString(ByVal StrVal As String, _
                                             ByVal MaxLength As Integer, _
                                             ByVal AllowNulls As Boolean) _
                               As String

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

            ' Char.MinValue counts as no value; every other character is quoted, with a quote
            ' character doubled.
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
            ' IIf yields the Integer 1 or 0 as Object, which becomes the string "1" or "0" on
            ' return.
            Return IIf(BoolVal, 1, 0)
        End Function

        Public Shared Function AsValueString(ByVal IntVal As Int32) As String
            Return IntVal.ToString
        End Function

        Public Shared Function AsValueString(ByVal DblVal As Double) _
                               As String
            ' Invariant culture formatting keeps a period as the decimal separator whatever the
            ' thread culture is.
            Return DblVal.ToString(System.Globalization.CultureInfo.InvariantCulture)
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
                                             Optional ByVal DateFmt As String = FULL_DATETIME_FORMAT, _
                                             Optional ByVal AllowNull As Boolean = False) _
                               As String
            ' Comparing with Nothing tests for the default DateTime, so only that value becomes
            ' NULL, and only when AllowNull is True; every other case is a quoted literal in
            ' DateFmt.
            If AllowNull _
            AndAlso DateTimeVal = Nothing Then
                Return "NULL"
            Else
                Return "'" & DateTimeVal.ToString(DateFmt) & "'"
            End If
        End Function

        ''' <summary>
        ''' DBNull gives the caller's NULLValue; anything else is converted with CType, which throws
        ''' when the conversion is impossible.
        ''' </summary>
        Public Shared Function GetStringValue(ByVal Item As Object, _
                                              ByVal NULLValue As String) _
                               As String

            If Convert.IsDBNull ( Item ) Then 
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
        ''' Same DBNull rule as GetIntegerValue, converting to Double.
        ''' </summary>
        Public Shared Function GetDoubleValue(ByVal Item As Object, _
                                              ByVal NULLValue As Double) _
                               As Double
            If Convert.IsDBNull(Item) Then
                Return NULLValue
            End If
            Return CType(Item, Double)
        End Function

        ''' <summary>
        ''' DBNull gives NULLValue; other items are converted to Date with CType.
        ''' </summary>
        Public Shared Function GetDateValue(ByVal Item As Object, _
                                            ByVal NULLValue As Date) _
                               As Date
            If Convert.IsDBNull(Item) Then
                Return NULLValue
            End If
            Return CType(Item, Date)
        End Function

        ''' <summary>
        ''' DBNull gives NULLValue; other items are converted to Boolean with CType.
        ''' </summary>
        Public Shared Function GetBooleanValue(ByVal Item As Object, _
                                            ByVal NULLValue As Boolean) _
                               As Boolean
            If Convert.IsDBNull(Item) Then
                Return NULLValue
            End If
            Return CType(Item, Boolean)
        End Function

        ''' <summary>
        ''' For a SqlCeException, it logs the error count, then one line per error with its index,
        ''' HResult, native error and message, then CmdText when it is not Nothing; any other
        ''' exception logs only the thread name and the message.
        ''' </summary>
        Public Sub LogException(ByVal Ex As Exception, ByVal CmdText As String)

            If TypeOf Ex Is SqlCeException Then
                Dim SqlEx As SqlCeException = CType(Ex, SqlCeException)

                AppLogger.LogMsg(LogLevel.Exceptions, _
                                 "SqlCeConnectionManager: SqlCeException: Count={0}", _
                                 SqlEx.Errors.Count)
                Dim iErr As Integer = 0
                For Each SqlErr As SqlCeError In SqlEx.Errors
                    AppLogger.LogMsg(LogLevel.Exceptions, _
                                     "SqlCeConnectionManager: SqlCeException: {0}, HResult={1}, NativeError={2}, Message={3}", _
                                     iErr, SqlErr.HResult, SqlErr.NativeError, SqlErr.Message)
                    iErr += 1
                Next

                If CmdText IsNot Nothing Then

                    AppLogger.LogMsg(LogLevel.Exceptions, _
                                     "SqlCeConnectionManager: SqlCeException: SQL Command = '{0}'", _
                                     CmdText)

                End If
            Else

                AppLogger.LogMsg(LogLevel.Exceptions, _
                                 "SqlCeConnectionManager: Exception: {0}, {1}", _
                                 Thread.CurrentThread.Name, Ex.Message)

            End If

        End Sub


    End Class

End Namespace
