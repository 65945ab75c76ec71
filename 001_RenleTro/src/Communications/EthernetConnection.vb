Imports System.Net.Sockets

Namespace Communications
    ''' <summary>
    ''' A ByteStreamIO on a TCP connection to IPAddress:Port.
    ''' </summary>
    Public Class EthernetConnection
        Inherits ByteStreamIO

        ''' <summary>
        ''' The address and port are kept so that each OpenStream call can build a new TcpClient for
        ''' them, which lets a link be reconnected after Disconnect.
        ''' </summary>
        Private mIPAddress As String
        Private mPort As Integer
        Private mClient As TcpClient = Nothing

        Public Sub New(ByVal IPAddress As String, ByVal Port As Integer)
            mIPAddress = IPAddress
            mPort = Port
        End Sub

        Protected Overrides Function OpenStream() As IO.Stream
            mClient = New TcpClient()
            ' If Connect throws, mClient already holds the new client; ByteStreamIO.Connect
            ' catches the exception and calls Disconnect, and CloseStream then closes that client.
            mClient.Connect(mIPAddress, mPort)
            Return mClient.GetStream()
        End Function

        Protected Overrides Sub CloseStream()
            If mClient IsNot Nothing Then mClient.Close()
            mClient = Nothing
        End Sub
    End Class
End Namespace
