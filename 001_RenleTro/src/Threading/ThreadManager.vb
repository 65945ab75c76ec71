Imports System.Threading

Namespace Threading
    ''' <summary>
    ''' Runs ThreadMain on its own background thread. ThreadMain ends when it sees ShutdownEvent
    ''' set; Start may be called again after a shutdown.
    ''' </summary>
    Public MustInherit Class ThreadManager
        Private mThread As Thread = Nothing
        Private mShutdownEvent As New ManualResetEvent(False)

        Public MustOverride ReadOnly Property Name() As String
        Protected MustOverride Sub ThreadMain()

        Protected ReadOnly Property ShutdownEvent() As ManualResetEvent
            Get
                Return mShutdownEvent
            End Get
        End Property

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return mThread IsNot Nothing AndAlso mThread.IsAlive
            End Get
        End Property

        Public Sub Start()
            If IsRunning Then
                If Not mShutdownEvent.WaitOne(0) Then Return
                ' A shutdown is under way: let the old thread finish first.
                mThread.Join()
            End If
            mShutdownEvent.Reset()
            mThread = New Thread(AddressOf ThreadMain)
            mThread.Name = Name
            mThread.IsBackground = True
            mThread.Start()
        End Sub

        Public Sub Shutdown()
            mShutdownEvent.Set()
        End Sub

        ''' <summary>Asks the thread to end and waits up to Milliseconds (-1 = forever); True when it ended.</summary>
        Public Function ShutdownWithWait(ByVal Milliseconds As Integer) As Boolean
            Shutdown()
            If mThread Is Nothing Then Return True
            Return mThread.Join(Milliseconds)
        End Function
    End Class
End Namespace
