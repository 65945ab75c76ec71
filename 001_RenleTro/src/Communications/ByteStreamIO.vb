Namespace Communications
    ''' <summary>
    ''' A two-way byte link. Connect opens it and starts a background thread that raises DataRx for
    ''' each chunk received; a failed Connect leaves it disconnected instead of throwing.
    ''' </summary>
    Public MustInherit Class ByteStreamIO
        Public Event DataRx(ByVal sender As ByteStreamIO, ByVal Data() As Byte, ByVal Count As Integer)

        Private mStream As IO.Stream = Nothing
        Private mRxThread As System.Threading.Thread = Nothing

        ''' <summary>Opens the link and returns its stream; throws when it cannot.</summary>
        Protected MustOverride Function OpenStream() As IO.Stream
        Protected MustOverride Sub CloseStream()

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return mStream IsNot Nothing
            End Get
        End Property

        Public Sub Connect()
            If IsConnected Then Return
            Try
                mStream = OpenStream()
                Dim RxThread As New System.Threading.Thread(AddressOf RxThreadMain)
                RxThread.IsBackground = True
                mRxThread = RxThread
                RxThread.Start(mStream)
            Catch ex As Exception
                Disconnect()
            End Try
        End Sub

        Public Sub Disconnect()
            mStream = Nothing
            Try
                CloseStream()
            Catch ex As Exception
            End Try
            ' The old reader ends before a new link can reuse the port's file number.
            Dim RxThread As System.Threading.Thread = mRxThread
            If RxThread IsNot Nothing AndAlso RxThread IsNot System.Threading.Thread.CurrentThread Then RxThread.Join(1000)
        End Sub

        Public Function Send(ByVal Data() As Byte, ByVal Count As Integer) As Boolean
            Dim Stream As IO.Stream = mStream
            If Stream Is Nothing Then Return False
            Try
                Stream.Write(Data, 0, Count)
                Stream.Flush()
                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function

        Private Sub RxThreadMain(ByVal State As Object)
            Dim Stream As IO.Stream = CType(State, IO.Stream)
            Dim Buffer(1023) As Byte
            ' Runs until this stream is closed or replaced; a read timeout only means no data yet.
            Do While mStream Is Stream
                Dim Count As Integer = 0
                Try
                    Count = Stream.Read(Buffer, 0, Buffer.Length)
                    If Count = 0 Then Exit Do
                Catch ex As TimeoutException
                    Continue Do
                Catch ex As Exception
                    Exit Do
                End Try
                Try
                    RaiseEvent DataRx(Me, Buffer, Count)
                Catch ex As Exception
                End Try
            Loop
            ' The peer closed the link.
            If mStream Is Stream Then Disconnect()
        End Sub
    End Class
End Namespace
