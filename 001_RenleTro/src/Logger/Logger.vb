' Defines the base for all loggers. LogMsg filters by level, LogMsgUncond stamps the current time,
' and LogTheMessage calls the subclass's LogMessage, falling back to an optional alternate logger
' when that returns False or throws. FormatMessage gives subclasses a single line of the form
' timestamp: level: text. LogMsg and LogMsgUncond swallow every exception, so logging through them
' never throws into the caller.
Namespace Logger

        Public MustInherit Class Logger
            '---[ PROTECTED: MEMBER VARS ]-------------------------------------------------------------------------------------------------------------
            Protected mCurrentLogLevel As LogLevel = LogLevel.Error
            ''' <summary>
            ''' Receives messages this logger fails to write; it is set only through the
            ''' constructors.
            ''' </summary>
            Protected mAltLogger As Logger = Nothing

            Protected mTimestampFormat As String = "yyyy-MM-dd HH:mm:ss"

            '---[ PROTECTED: CTOR ]--------------------------------------------------------------------------------------------------------------------
            Public Sub New()
                mCurrentLogLevel = LogLevel.Error
                mAltLogger = Nothing
            End Sub
            Public Sub New(ByVal AltLogger As Logger)
                mCurrentLogLevel = LogLevel.Error
                mAltLogger = AltLogger
            End Sub

            Public Sub New(ByVal LogLevel As LogLevel)
                CurrentLogLevel = LogLevel
                mAltLogger = Nothing
            End Sub
            Public Sub New(ByVal LogLevel As LogLevel, ByVal AltLogger As Logger)
                CurrentLogLevel = LogLevel
                mAltLogger = AltLogger
            End Sub

            '---[ PUBLIC: PROPERTIES ]-----------------------------------------------------------------------------------------------------------------
            Public Property CurrentLogLevel() As LogLevel
                Get
                    Return mCurrentLogLevel
                End Get
                Set(ByVal value As LogLevel)
                    mCurrentLogLevel = value
                End Set
            End Property

            Public Property TimestampFormat() As String
                Get
                    Return mTimestampFormat
                End Get
                Set(ByVal value As String)
                    mTimestampFormat = value
                End Set
            End Property


            '---[ PUBLIC: METHODS ]--------------------------------------------------------------------------------------------------------------------
            Public Sub LogMsg(ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object)
                ' A message passes when its LogLevel value is at or below the threshold, so
                ' raising CurrentLogLevel lets more levels through.
                If Level <= mCurrentLogLevel Then
                    LogMsgUncond(Level, Fmt, Params)
                End If
            End Sub

            Public Sub LogMsgUncond(ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object)
                Try
                    ' Exceptions from LogTheMessage, including any from the alternate logger, stop
                    ' here.
                    LogTheMessage(Date.Now(), Level, Fmt, Params)
                Catch ex As Exception

                End Try
            End Sub

            Protected Sub LogTheMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object)
                Dim Logged As Boolean = False
                Try
                    Logged = LogMessage(Timestamp, Level, Fmt, Params)
                Catch ex As Exception

                End Try

                '-- If we have an alt logger then use it to log the data */
                If Logged = False Then
                    If mAltLogger IsNot Nothing Then
                        ' Calls the alternate logger's LogMessage directly, so its level filter
                        ' and its own alternate are skipped, and the original timestamp is kept.
                        mAltLogger.LogMessage(Timestamp, Level, Fmt, Params)
                    End If
                End If
            End Sub


            '---[ PROTECTED: METHODS ]-----------------------------------------------------------------------------------------------------------------
            Protected Friend MustOverride Function LogMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object) As Boolean

            Protected Function FormatMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object) As String
                Dim Message As String = "?"
                Try
                    Message = String.Format(Fmt, Params)
                Catch ex As Exception
                    ' Fmt goes in as argument {1}, so braces inside it cannot break this fallback
                    ' text; Level, at index 0, does not appear.
                    Message = String.Format("Exception in Logger.FormatMessage (Fmt='{1}')", Level, Fmt)
                End Try

                ' The level is written by its enum name, between the formatted timestamp and the
                ' message.
                Return String.Format("{0}: {1}: {2}", Timestamp.ToString(mTimestampFormat), Level, Message)
            End Function
        End Class

End Namespace
