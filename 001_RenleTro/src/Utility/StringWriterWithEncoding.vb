Imports System.IO
Imports System.Text

Namespace Utility
    Public Class StringWriterWithEncoding
        Inherits StringWriter

        Private mEncoding As Encoding

        Public Sub New(ByVal Encoding As Encoding)
            mEncoding = Encoding
        End Sub
        Public Sub New(ByVal sb As StringBuilder, ByVal Encoding As Encoding)
            MyBase.New(sb)

            mEncoding = Encoding
        End Sub

        ''' <summary>
        ''' Replaces the base class's UTF-16 report; it returns Nothing if the writer was built with
        ''' Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property Encoding() As Encoding
            Get
                Return mEncoding
            End Get
        End Property
    End Class
End Namespace
