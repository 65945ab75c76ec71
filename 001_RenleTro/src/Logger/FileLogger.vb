' Appends formatted log lines to one UTF-8 text file per day, named from a directory, a prefix and
' the message date. The constructors set the directory: either the common application data folder
' under company and product name, or one the caller gives. LogMessage formats each line through
' the base FormatMessage and then calls LogMessageToFile. Failures are swallowed and reported as
' False, which lets the base class try its alternate logger.
Namespace Logger

    Public Class FileLogger
        Inherits Logger
        '---[ PROTECTED: MEMBER VARS ]-----------------------------------------------------------------------------------------------------------
        Protected mLogFileDir As String = Nothing
        Protected mLogFileNamePrefix As String = Nothing

        ''' <summary>
        ''' This is an instance field, so it orders writes only within this FileLogger; separate
        ''' instances writing to the same file do not share it.
        ''' </summary>
        Protected mLogFileLockObj As New Object() ' Ref: BuildLogFileName() and LogMessageToFile() */

        '---[ PUBLIC: CTOR ]----------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            InitLogFilePath()
            mLogFileNamePrefix = My.Application.Info.AssemblyName
        End Sub

        Public Sub New(ByVal LogLevel As LogLevel)
            MyBase.New(LogLevel)
            InitLogFilePath()
            mLogFileNamePrefix = My.Application.Info.AssemblyName
        End Sub

        ''' <summary>
        ''' If LogFileDir cannot be resolved or created, the directory stays Nothing and every write
        ''' then fails and returns False.
        ''' </summary>
        Public Sub New(ByVal LogLevel As LogLevel, ByVal LogFileDir As String, ByVal LogFileNamePrefix As String)
            MyBase.New(LogLevel)
            SetLogFileDirectory(LogFileDir)
            mLogFileNamePrefix = LogFileNamePrefix
        End Sub

        '---[ PUBLIC: PROPERTIES ]-----------------------------------------------------------------------------------------------------------------
        Public Property LogFilePath() As String
            Get
                Return mLogFileDir
            End Get
            Set(ByVal value As String)
                SetLogFileDirectory(value)
            End Set
        End Property

        Public ReadOnly Property LogFileNamePrefix() As String
            Get
                Return mLogFileNamePrefix
            End Get
        End Property

        Public ReadOnly Property CurrentLogFileName() As String
            Get
                Return BuildLogFileName(Date.Now)
            End Get
        End Property


        '---[ PUBLIC: MEMBER METHODS ]-------------------------------------------------------------------------------------------------------------
        Public Sub SetLogFileDirectory(ByVal Dir As String)
            ' Makes the path absolute against the current directory and creates it if absent; on
            ' any error the previous directory is kept.
            Try
                Dir = System.IO.Path.GetFullPath(Dir)
                If System.IO.Directory.Exists(Dir) = False Then
                    System.IO.Directory.CreateDirectory(Dir)
                End If

                mLogFileDir = Dir
            Catch ex As Exception

            End Try
        End Sub


        '---[ PROTECTED: MEMBER METHODS ]----------------------------------------------------------------------------------------------------------
        Protected Friend Overrides Function LogMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object) As Boolean
            Try
                Return LogMessageToFile(Timestamp, FormatMessage(Timestamp, Level, Fmt, Params))
            Catch ex As Exception

            End Try
            Return False
        End Function

        Protected Function BuildLogFileName(ByVal dt As Date) As String
            ' Gives <dir>\<prefix> - yyyy-MM-dd.log, so each calendar day of the timestamp gets
            ' its own file.
            Return System.IO.Path.Combine(mLogFileDir, mLogFileNamePrefix & " - " & dt.ToString("yyyy-MM-dd") & ".log")
        End Function

        Protected Function LogMessageToFile(ByVal Timestamp As Date, ByVal Message As String) As Boolean


            Try
                ' Checks on every write, so a folder deleted while the program runs is created
                ' again.
                If System.IO.Directory.Exists(mLogFileDir) = False Then
                    System.IO.Directory.CreateDirectory(mLogFileDir)
                End If

                ' Only allow one message to be added to the log at a time Since other loggers may use it/thread contention has been experienced.
                SyncLock mLogFileLockObj
                    ' The file is picked by the message timestamp, not the clock at write time,
                    ' and is opened in append mode and closed again for each message.
                    Dim Filename As String = BuildLogFileName(Timestamp)
                    Using sw As New IO.StreamWriter(Filename, True, System.Text.Encoding.UTF8)
                        sw.WriteLine(Message)
                    End Using
                End SyncLock
                Return True
            Catch ex As Exception

            End Try

            Return False
        End Function

        Protected Sub InitLogFilePath()
            ' The method is not Shared, so this Static local belongs to the instance and the path
            ' is worked out once per FileLogger.
            Static mLocalLogFilePath As String = Nothing
            If mLocalLogFilePath Is Nothing Then
                mLocalLogFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                mLocalLogFilePath = IO.Path.Combine(mLocalLogFilePath, My.Application.Info.CompanyName)
                mLocalLogFilePath = IO.Path.Combine(mLocalLogFilePath, My.Application.Info.ProductName)
            End If

            SetLogFileDirectory(mLocalLogFilePath)
        End Sub
    End Class

End Namespace
