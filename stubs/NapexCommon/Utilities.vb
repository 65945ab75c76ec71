' Stand-in for NapexCommon.Utilities, from the maker's common library, which is not available
' here. Only the helpers Armory calls, written from those calls.

Public Module Utilities

    ''' <summary>
    ''' The exception's message followed by those of its inner exceptions, one per line.
    ''' </summary>
    Public Function getFullErrorMessage(ByVal ex As Exception) As String
        Dim msg As String = ex.Message
        ex = ex.InnerException
        While ex IsNot Nothing
            msg &= vbCrLf & ex.Message
            ex = ex.InnerException
        End While
        Return msg
    End Function

    ''' <summary>
    ''' A new document holding only its XML declaration; callers append the root element.
    ''' </summary>
    Public Function setupXMLDocument() As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument
        doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        Return doc
    End Function

    ''' <summary>
    ''' True for a True Boolean, a non-zero number, or the text True/T/Yes/Y/On in any case;
    ''' False for anything else, Nothing and DBNull included.
    ''' </summary>
    Public Function anythingToBoolean(ByVal Value As Object) As Boolean
        If Value Is Nothing OrElse IsDBNull(Value) Then Return False
        Dim s As String = Value.ToString.Trim
        If IsNumeric(s) Then Return CDbl(s) <> 0
        Select Case s.ToUpper
            Case "TRUE", "T", "YES", "Y", "ON"
                Return True
        End Select
        Return False
    End Function

End Module
