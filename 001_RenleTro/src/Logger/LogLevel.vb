Namespace Logger
    ''' <summary>
    ''' Message levels, most severe first: a logger passes a message whose value is at or below its
    ''' CurrentLogLevel. The other names are aliases the callers use for the same levels.
    ''' </summary>
    Public Enum LogLevel
        Fatal = 0
        Critical = 1
        CriticalError = Critical
        [Error] = 2
        Err = [Error]
        ERROR_MSG = [Error]
        Exceptions = 3
        Warning = 4
        WARNING_MSG = Warning
        Minimal = 5
        LowLevel = 6
        MediumLevel = 7
        Normal = 8
        Information = 9
        Configuration = 10
        Logi = 11
        Debug = 12
    End Enum
End Namespace
