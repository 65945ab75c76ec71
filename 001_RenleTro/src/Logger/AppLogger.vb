' Keeps a process-wide list of Logger objects and passes each message to all of them, locking the
' list so adding, removing and logging never overlap. The list starts with a DebugLogger and a
' FileLogger, both at LogLevel.Error.
Namespace Logger

    Public Module AppLogger
        Private mLoggerList As Generic.List(Of Logger)
        Sub New()
            mLoggerList = New Generic.List(Of Logger)
            mLoggerList.Add(New DebugLogger(LogLevel.Error))
            mLoggerList.Add(New FileLogger(LogLevel.Error))
        End Sub

        Public Sub Clear()
            SyncLock mLoggerList
                mLoggerList.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Adding an instance already in the list, as judged by Contains, has no effect, so that
        ''' instance still logs each message once.
        ''' </summary>
        Public Sub Add(ByVal Logger As Logger)
            SyncLock mLoggerList
                If mLoggerList.Contains(Logger) = False Then
                    mLoggerList.Add(Logger)
                End If
            End SyncLock
        End Sub

        Public Sub Remove(ByVal Logger As Logger)
            SyncLock mLoggerList
                If mLoggerList.Contains(Logger) Then
                    mLoggerList.Remove(Logger)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Each logger still applies its own level filter, and an exception from one logger is
        ''' swallowed so the rest still get the message.
        ''' </summary>
        Public Sub LogMsg(ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object)
            SyncLock mLoggerList
                For Each Logger As Logger In mLoggerList
                    Try
                        Logger.LogMsg(Level, Fmt, Params)
                    Catch ex As Exception

                    End Try
                Next
            End SyncLock
        End Sub

        Public Sub LogMsgUncond(ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object)
            SyncLock mLoggerList
                For Each Logger As Logger In mLoggerList
                    Logger.LogMsgUncond(Level, Fmt, Params)
                Next
            End SyncLock
        End Sub
    End Module

End Namespace
