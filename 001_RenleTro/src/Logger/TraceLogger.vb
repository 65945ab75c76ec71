' Writes each formatted message as one line to the System.Diagnostics.Trace listeners and returns
' True once it is written.
Namespace Logger

    Public Class TraceLogger
        Inherits Logger
        '---[ PUBLIC: CTOR ]----------------------------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub

        Public Sub New(ByVal LogLevel As LogLevel)
            MyBase.New(LogLevel)
        End Sub

        '---[ PUBLIC ]----------------------------------------------------------------------------------------------------------------------------
        Protected Friend Overrides Function LogMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object) As Boolean
            Try
                Trace.WriteLine(FormatMessage(Timestamp, Level, Fmt, Params))
                Return True

            Catch ex As Exception
                ' If formatting or writing throws, only the exception message goes to Trace, and
                ' the False result sends the original message to the alternate logger.
                Trace.WriteLine("Exception in TraceLogger.LogMessage: " & ex.Message)
            End Try
            Return False
        End Function
    End Class

End Namespace
