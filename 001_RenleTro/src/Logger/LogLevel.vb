Namespace Logger
    ''' <summary>
    ''' Message levels, most severe first: a logger passes a message whose value is at or below its
    ''' CurrentLogLevel. Every name has its own value, so a line shows the name its caller used;
    ''' the callers' variants of a level sit just before it, so a logger at Error still passes them.
    ''' </summary>
    Public Enum LogLevel
        Fatal = 0
        Critical = 1
        CriticalError = 2
        Exceptions = 3
        Err = 4
        ERROR_MSG = 5
        [Error] = 6
        WARNING_MSG = 7
        Warning = 8
        Minimal = 9
        LowLevel = 10
        MediumLevel = 11
        Normal = 12
        Information = 13
        Configuration = 14
        Logi = 15
        Debug = 16
    End Enum
End Namespace
