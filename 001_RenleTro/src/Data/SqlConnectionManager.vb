Imports System.Data.SqlClient

Namespace Data
    Public MustInherit Class SqlConnectionManager
        '---[ PUBLIC: MEMBER CONSTANTS ]-----------------------------------------------------------------------------------------------------------
        Public Const FULL_DATETIME_FORMAT As String = "yyyy-MM-ddTHH:mm:ss.fff"

        '---[ PROTECTED: MEMBER VARIABLES ]--------------------------------------------------------------------------------------------------------
        Protected mLockObject As Object
        ''' <summary>
        ''' Nothing until OpenDatabase succeeds, and Nothing again after CloseDatabase or a failed
        ''' open; the Execute methods use it without checking.
        ''' </summary>
        Protected mSqlConnection As SqlConnection

        '---[ PROTECTED: CTOR ]--------------------------------------------------------------------------------------------------------------------
        Protected Sub New()
            mLockObject = New Object()
        End Sub

        '---[ PUBLIC: PROPERTIES ]-----------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property IsOpen() As Boolean
            Get
                ' Reports False for no connection and for any state other than Open, such as
                ' Closed or Broken.
                If mSqlConnection Is Nothing OrElse mSqlConnection.State <> ConnectionState.Open Then
                    Return False
                End If

                Return True
            End Get
        End Property

        '----------------------------------------------------------------------------------------------------------------------------------------
        Public Sub OpenDatabase(ByVal ConnectionString As String, Optional ByVal ConnnectionTimeout As Int32 = 5)
            ' Reopening first closes and drops the previous connection, so at most one connection
            ' is held.
            If mSqlConnection IsNot Nothing Then
                mSqlConnection.Close()
                mSqlConnection = Nothing
            End If

            ' The timeout in seconds, 5 by default, is put into the connection string through
            ' Misc.SetSqlConnectTimeout before the connection is built.
            ConnectionString = Misc.SetSqlConnectTimeout(ConnectionString, ConnnectionTimeout)
            Try
                mSqlConnection = New SqlConnection(ConnectionString)
                mSqlConnection.Open()
            Catch ex As Exception
                ' A failed open is logged and swallowed and leaves the field Nothing, so callers
                ' learn of it only through IsOpen.
                mSqlConnection = Nothing
                LogException(ex, Nothing)
            End Try
        End Sub

        Public Sub CloseDatabase()
            ' Calling this when nothing is open does nothing.
            If mSqlConnection IsNot Nothing Then
                mSqlConnection.Close()
                mSqlConnection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' The caller owns the returned reader and must close it. Unlike the other Execute methods,
        ''' this one neither locks nor catches, so every error reaches the caller, including the one
        ''' raised when no connection is open.
        ''' </summary>
        Public Function ExecuteQuery(ByVal CmdText As String) As SqlDataReader
            Dim Cmd As SqlCommand = mSqlConnection.CreateCommand()
            Cmd.CommandText = CmdText
            Return Cmd.ExecuteReader
        End Function

        '----------------------------------------------------------------------------------------------------------------------------------------
        Public Function ExecuteNonQuery(ByVal CmdText As String) As Int32
            ' Stays -1 when every attempt fails; SqlCommand also returns -1 for statements that
            ' report no row count, so -1 alone does not prove failure.
            Dim nUpdated As Int32 = -1

            SyncLock mLockObject
                Dim Lap As Int32
                Dim Retry As Boolean
                Retry = False
                Lap = 0
                ' Runs at most twice: Lap is 1 on the first pass, so a deadlock there sets Retry,
                ' and a deadlock on pass 2 is logged and ends the loop.
                Do
                    Try
                        Lap += 1
                        Retry = False
                        Dim Cmd As SqlCommand = mSqlConnection.CreateCommand()
                        Cmd.CommandText = CmdText
                        nUpdated = Cmd.ExecuteNonQuery()
                    Catch sql_ex As SqlException
                        ' SQL Server error 1205 marks this session as a deadlock victim. The wait
                        ' of 200 to 499 ms happens while mLockObject is held, so other callers
                        ' wait too.
                        If sql_ex.Number = 1205 And Lap < 2 Then
                            System.Threading.Thread.Sleep(New Random().Next(200, 500))
                            Retry = True
                        Else
                            LogException(sql_ex, CmdText)
                        End If
                    Catch ex As Exception
                        LogException(ex, CmdText)
                    End Try
                Loop While Retry = True
            End SyncLock
            Return nUpdated
        End Function

        ''' <summary>
        ''' Follows the same retry rules, but on a command the caller built, so its parameters and
        ''' transaction stay in place; CommandText is overwritten on each attempt.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal SqlCmd As SqlCommand, ByVal CmdText As String) As Int32
            Dim nUpdated As Int32 = -1

            SyncLock mLockObject
                Dim Lap As Int32
                Dim Retry As Boolean
                Retry = False
                Lap = 0
                Do
                    Try
                        Lap += 1
                        Retry = False
                        SqlCmd.CommandText = CmdText
                        nUpdated = SqlCmd.ExecuteNonQuery()
                    Catch sql_ex As SqlException
                        If sql_ex.Number = 1205 And Lap < 2 Then
                            System.Threading.Thread.Sleep(New Random().Next(200, 500))
                            Retry = True
                        Else
                            LogException(sql_ex, CmdText)
                        End If
                    Catch ex As Exception
                        LogException(ex, CmdText)
                    End Try
                Loop While Retry = True
            End SyncLock
            Return nUpdated
        End Function

        ''' <summary>
        ''' Returns column 0 of the first row, or DBNull.Value when that column is SQL NULL, and
        ''' Nothing when there is no row or any step fails. Later rows are ignored.
        ''' </summary>
        Public Function ExecuteSingleItemQuery(ByVal CmdText As String) As Object
            Dim Item As Object = Nothing

            SyncLock mLockObject
                Try
                    Dim Cmd As SqlCommand = mSqlConnection.CreateCommand()
                    Cmd.CommandText = CmdText

                    Dim Reader As SqlDataReader = Cmd.ExecuteReader
                    Try
                        If Reader.Read() Then
                            Try
                                Item = Reader.Item(0)
                            Catch ex As Exception
                                Item = Nothing
                                LogException(ex, CmdText)
                            End Try
                        End If
                    Catch ex As Exception
                        LogException(ex, CmdText)
                    Finally
                        ' Closing in Finally frees the connection for the next command even when
                        ' reading fails.
                        Reader.Close()
                    End Try
                Catch ex As Exception
                    LogException(ex, CmdText)
                End Try
            End SyncLock

            Return Item
        End Function

        ''' <summary>
        ''' Returns 0 for no row, a NULL value, a failed query, or a value that cannot convert to
        ''' Int32; an Int64 from COUNT_BIG converts if it fits.
        ''' </summary>
        Public Function ExecuteCountQuery(ByVal CmdText As String) As Int32
            Dim nCount As Int32 = 0

            Try
                Dim Scalar = ExecuteSingleItemQuery(CmdText)
                If Scalar IsNot Nothing Then
                    Try
                        nCount = CType(Scalar, Int32)
                    Catch ex As Exception
                        nCount = 0
                    End Try
                Else
                    nCount = 0
                End If

            Catch ex As Exception
                LogException(ex, CmdText)
            End Try

            Return nCount
        End Function


        '---[ PUBLIC: STATIC MEMBERS ]-------------------------------------------------------------------------------------------------------------
        Public Shared Function AsValueString(ByVal StrVal As String, ByVal MaxLength As Int32, ByVal AllowNulls As Boolean) As String
            Dim Val As String = "''"
            If StrVal IsNot Nothing Then
                If StrVal.Length > MaxLength Then StrVal = StrVal.Substring(0, MaxLength)

                Val = "'" & StrVal.Replace("'", "''") & "'"
            Else
                If AllowNulls Then
                    Val = "NULL"
                Else
                    Val = "''"
                End If
            End If

            Return Val
        End Function

        Public Shared Function AsValueString(ByVal CharVal As Char, ByVal AllowNulls As Boolean) As String
            Dim Val As String = "''"
            ' Comparing with Nothing compares against Chr(0), so that character takes the null
            ' branch instead of being quoted.
            If CharVal <> Nothing Then
                Val = "'" & CStr(CharVal).Replace("'", "''") & "'"
            Else
                If AllowNulls Then
                    Val = "NULL"
                Else
                    Val = "''"
                End If
            End If

            Return Val
        End Function

        Public Shared Function AsValueString(ByVal BoolVal As Boolean) As String
            ' IIf gives a boxed Integer that converts implicitly to the text 1 or 0.
            Return IIf(BoolVal, 1, 0)
        End Function
        Public Shared Function AsValueString(ByVal IntVal As Int32) As String
            Return IntVal.ToString()
        End Function
        Public Shared Function AsValueString(ByVal DblVal As Double) As String
            ' With the invariant culture, the decimal separator is always a period, whatever the
            ' thread culture: 1.5 never becomes 1,5.
            Return DblVal.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Function
        Public Shared Function AsValueString(ByVal LongVal As Int64) As String
            Return LongVal.ToString()
        End Function
        Public Shared Function AsValueString(ByVal UIntVal As UInt32) As String
            Return UIntVal.ToString()
        End Function
        Public Shared Function AsValueString(ByVal ULongVal As UInt64) As String
            Return ULongVal.ToString()
        End Function
        Public Shared Function AsValueString(ByVal DateTimeVal As Date, Optional ByVal DateFmt As String = FULL_DATETIME_FORMAT, Optional ByVal AllowNull As Boolean = False) As String
            ' Date.MinValue means "no date" only when AllowNull is True; otherwise it is formatted
            ' and quoted like any other date.
            If AllowNull AndAlso DateTimeVal = Date.MinValue Then
                Return "NULL"
            Else
                Return "'" & DateTimeVal.ToString(DateFmt) & "'"
            End If
        End Function

        '----------------------------------------------------------------------------------------------------------------------------------------
        Public Shared Function GetStringValue(ByVal Item As Object, ByVal NULLValue As String, Optional ByVal TrimValue As Boolean = False) As String
            ' Only DBNull maps to NULLValue. A Nothing item, such as the no-row result of
            ' ExecuteSingleItemQuery, goes through CType instead and gives Nothing, trimmed or not.
            If Convert.IsDBNull(Item) Then Return NULLValue
            If TrimValue AndAlso Item IsNot Nothing Then
                Return CType(Item, String).Trim
            Else
                Return CType(Item, String)
            End If

        End Function
        ''' <summary>
        ''' As with GetStringValue, only DBNull gives NULLValue. A Nothing item converts through
        ''' CType to the type's default: 0 here, and False or Date.MinValue in the sibling helpers.
        ''' Values that do not convert throw InvalidCastException.
        ''' </summary>
        Public Shared Function GetIntegerValue(ByVal Item As Object, ByVal NULLValue As Int32) As Int32
            If Convert.IsDBNull(Item) Then Return NULLValue
            Return CType(Item, Int32)
        End Function
        Public Shared Function GetDoubleValue(ByVal Item As Object, ByVal NULLValue As Double) As Double
            If Convert.IsDBNull(Item) Then Return NULLValue
            Return CType(Item, Double)
        End Function
        Public Shared Function GetDecimalValue(ByVal Item As Object, ByVal NULLValue As Decimal) As Decimal
            If Convert.IsDBNull(Item) Then Return NULLValue
            Return CType(Item, Decimal)
        End Function
        Public Shared Function GetDateValue(ByVal Item As Object, ByVal NULLValue As Date) As Date
            If Convert.IsDBNull(Item) Then Return NULLValue
            Return CType(Item, Date)
        End Function
        Public Shared Function GetBooleanValue(ByVal Item As Object, ByVal NULLValue As Boolean) As Boolean
            If Convert.IsDBNull(Item) Then Return NULLValue
            Return CType(Item, Boolean)
        End Function

        '----------------------------------------------------------------------------------------------------------------------------------------
        Public Sub LogException(ByVal Ex As Exception, ByVal CmdText As String)
            Dim sql_ex As SqlException = TryCast(Ex, SqlException)
            If sql_ex IsNot Nothing Then
                Logger.AppLogger.LogMsg(Logger.LogLevel.Information, "SqlConnectionManager: SqlException: Count={0}", sql_ex.Errors.Count)
                Dim nError As Int32 = 0
                For Each SqlErr As SqlError In sql_ex.Errors
                    Logger.AppLogger.LogMsg(Logger.LogLevel.Information, "SqlConnectionManager: SqlException: {0}, State={1}, Number={2}, Message={3}", nError, SqlErr.State, SqlErr.Number, SqlErr.Message)
                    nError += 1
                Next
                If CmdText IsNot Nothing Then Logger.AppLogger.LogMsg(Logger.LogLevel.Information, "SqlConnectionManager: SqlException: SQL Command = '{0}'", CmdText)
            Else
                Logger.AppLogger.LogMsg(Logger.LogLevel.Information, "SqlConnectionManager: Exception: {0}, {1}", System.Threading.Thread.CurrentThread.Name, Ex)
            End If
        End Sub

    End Class

End Namespace
