' Holds small lookup records for asset qualifications, qualification definitions and asset types,
' each filled from a DataRow whose columns carry the field names. DBNull in an integer column
' makes the constructor throw, while text columns read through ToString become empty strings.
Option Explicit On
Imports NapexCommon

Public Class AssetQualification

    Public AssetID As Integer
    Public QualID As String

    Public Sub New(oDR As DataRow)
        AssetID = oDR("AssetID")
        QualID = oDR("QualID").ToString
    End Sub

    ''' <summary>
    ''' The integer id is stored as its text form, so both constructors leave QualID holding a
    ''' string.
    ''' </summary>
    Public Sub New(AssetID As Integer, qualid As Integer)
        Me.AssetID = AssetID
        Me.QualID = qualid
    End Sub
End Class

Public Class QualificationDefinition
    Public QualLevel As String
    Public Description As String
    Public QualID As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Child element names are matched case-insensitively and any others are skipped; QualLevel
    ''' stays unset here, and QUALID text that is not a number makes the assignment throw.
    ''' </summary>
    Public Sub New(xNode As Xml.XmlNode)
        For Each el As Xml.XmlNode In xNode.ChildNodes
            Select Case el.Name.ToUpper
                Case "QUALID"
                    Me.QualID = el.InnerText
                Case "QUALDESCRIPTION"
                    Me.Description = el.InnerText
            End Select
        Next
    End Sub

    Public Sub New(oDR As DataRow)
        Me.QualID = oDR("QualID")
        Me.Description = oDR("QualDescription").ToString
        Me.QualLevel = oDR("QualLevel").ToString
    End Sub
End Class

Public Class AssetType
    Public AssetCode As String
    Public AssetDescription As String
    Public UseDates As Boolean
    Public Sub New()

    End Sub

    Public Sub New(oDR As DataRow)
        Me.AssetCode = oDR("AssetCode").ToString
        Me.AssetDescription = oDR("AssetDescription").ToString
        Me.UseDates = Utilities.anythingToBoolean(oDR("UseDates").ToString)
    End Sub
End Class
