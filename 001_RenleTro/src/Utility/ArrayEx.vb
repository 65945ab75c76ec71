Imports System.Runtime.CompilerServices

Namespace Utility
    ''' <summary>
    ''' Byte array helpers used by the reader drivers.
    ''' </summary>
    Public Module ArrayEx
        ''' <summary>Returns a new array of the first aCount bytes of a followed by the first bCount bytes of b</summary>
        Public Function Concat(ByVal a() As Byte, ByVal aCount As Integer, ByVal b() As Byte, ByVal bCount As Integer) As Byte()
            Dim Result(aCount + bCount - 1) As Byte
            Array.Copy(a, 0, Result, 0, aCount)
            Array.Copy(b, 0, Result, aCount, bCount)
            Return Result
        End Function

        ''' <summary>Copies Src into Dst from DstIndex on, last byte of Src first</summary>
        Public Sub PutInReverse(ByVal Src() As Byte, ByVal Dst() As Byte, ByVal DstIndex As Integer)
            For i As Integer = 0 To Src.Length - 1
                Dst(DstIndex + i) = Src(Src.Length - 1 - i)
            Next
        End Sub

        ''' <summary>Returns a reversed copy of Bytes</summary>
        <Extension()>
        Public Function GetInReverse(ByVal Bytes() As Byte) As Byte()
            Dim Result(Bytes.Length - 1) As Byte
            PutInReverse(Bytes, Result, 0)
            Return Result
        End Function

        ''' <summary>Each byte formatted with Format, joined by Separator, e.g. "0A 1B"</summary>
        Public Function AsString(ByVal Bytes() As Byte, ByVal Format As String, ByVal Separator As String) As String
            If Bytes Is Nothing Then Return ""
            Return String.Join(Separator, Bytes.Select(Function(b) b.ToString(Format)))
        End Function

        Public Function Clone(ByVal Bytes() As Byte) As Byte()
            If Bytes Is Nothing Then Return Nothing
            Return CType(Bytes.Clone(), Byte())
        End Function
    End Module
End Namespace
