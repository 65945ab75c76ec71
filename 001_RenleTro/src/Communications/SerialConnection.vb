Imports System.IO.Ports

Namespace Communications
    ''' <summary>
    ''' A ByteStreamIO on a serial port.
    ''' </summary>
    Public Class SerialConnection
        Inherits ByteStreamIO

        Private mPort As SerialPort

        Public Sub New(ByVal PortName As String, ByVal BaudRate As Integer, ByVal Parity As Parity, ByVal DataBits As Integer, ByVal StopBits As StopBits)
            mPort = New SerialPort(PortName, BaudRate, Parity, DataBits, StopBits)
            ' The reader thread wakes this often to see whether the link was closed.
            mPort.ReadTimeout = 200
        End Sub

        Protected Overrides Function OpenStream() As IO.Stream
            mPort.Open()
            Return mPort.BaseStream
        End Function

        Protected Overrides Sub CloseStream()
            If mPort.IsOpen Then mPort.Close()
        End Sub
    End Class
End Namespace
