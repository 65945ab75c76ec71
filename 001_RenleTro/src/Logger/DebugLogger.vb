' Defines a Logger subclass whose LogMessage writes nothing and reports every message as handled
' by returning True, so the base class never passes its messages on to an alternate logger.
Namespace Logger

    Public Class DebugLogger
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
                Return True
            Catch ex As Exception

            End Try
            Return False
        End Function
    End Class

End Namespace
