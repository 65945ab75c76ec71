' Holds one qualification held by an employee: its ID, the dates it was earned and expires, a
' serial number and a description. Instances come from an XML node or from a row of the
' qualification join query that EmployeeRecord runs. Both of these constructors absorb conversion
' errors instead of throwing.
Imports System.Xml
Imports NapexCommon

Public Class UserQualification
    Public QualID As Integer
    Public UserID As Integer
    Public DateQualified As Date
    Public ExpirationDate As Date
    Public SerialNumber As String
    Public QualDescription As String

    Public Sub New(UserID As Integer, QualID As Integer)
        Me.UserID = UserID
        Me.QualID = QualID
    End Sub

    ''' <summary>
    ''' Only QualID is set here; every other field keeps its default.
    ''' </summary>
    Public Sub New(ByVal QualificationID As Integer, Optional ByVal SerialNumber As String = "")
        QualID = QualificationID
    End Sub

    Public Sub New(ByVal qNode As XmlNode)
        Try

            ' Element names are matched case-insensitively and unknown elements are ignored. A
            ' failed conversion stops the loop and is logged without being rethrown.
            For Each qChNode As XmlNode In qNode.ChildNodes
                Select Case qChNode.Name.ToUpper
                    Case "QUALID"
                        QualID = CInt(qChNode.InnerText)
                    Case "DESCRIPTION"
                        QualDescription = qChNode.InnerText
                    Case "EXPIRES"
                        ExpirationDate = CDate(qChNode.InnerText)
                    Case "DATEQUALIFIED"
                        DateQualified = CDate(qChNode.InnerText)
                End Select
            Next


        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsgUncond(RenleTro.Logger.LogLevel.MINIMAL, "Error creating new user qualifiction from xml node:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Public Sub New(ByVal oDR As DataRow)
        Try
            QualID = CInt(oDR("QualID").ToString)
            SerialNumber = oDR.Item("SerialNumber").ToString
            ' A NULL date arrives as DBNull rather than Nothing, so CDate receives an empty string
            ' and throws. The empty Catch then leaves this field and every later one at its
            ' default.
            If oDR.Item("DateQualified") IsNot Nothing Then DateQualified = CDate(oDR.Item("DateQualified").ToString) Else DateQualified = CDate("01/01/1900")
            If oDR.Item("ExpirationDate") IsNot Nothing Then ExpirationDate = CDate(oDR.Item("ExpirationDate").ToString) Else ExpirationDate = CDate("01/01/1900")
            QualDescription = oDR.Item("QualDescription").ToString
        Catch ex As Exception

        End Try
    End Sub
End Class
