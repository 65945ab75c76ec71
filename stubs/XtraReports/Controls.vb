' A stand-in for the DevExpress XtraReports bands and controls the Armory reports use (DevExpress is not available here).
Namespace XtraReports.UI

    Public Enum XRColumnSortOrder
        None
        Ascending
        Descending
    End Enum

    Public Class GroupField
        Public FieldName As String
        Public SortOrder As XRColumnSortOrder
        Public Sub New(ByVal fieldName As String, ByVal sortOrder As XRColumnSortOrder)
            Me.FieldName = fieldName
            Me.SortOrder = sortOrder
        End Sub
    End Class

    Public Class XRBinding
        Public PropertyName, DataMember, FormatString As String
        Public DataSource As Object
        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String)
            Me.New(propertyName, dataSource, dataMember, "")
        End Sub
        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formatString As String)
            Me.PropertyName = propertyName
            Me.DataSource = dataSource
            Me.DataMember = dataMember
            Me.FormatString = formatString
        End Sub
    End Class

    Public Class FormattingRule
        Public Name As String
    End Class

    ''' <summary>
    ''' This stub has only two flags; DevExpress's StylePriority has one for each style property,
    ''' such as UseBackColor and UseTextAlignment.
    ''' </summary>
    Public Class StylePriority
        Public UseFont As Boolean = True
        Public UseForeColor As Boolean = True
    End Class

    Public Class XRControl
        Public Name As String = ""
        Public Text As String = ""
        Public Font As Font
        Public ForeColor As Color
        Public AutoWidth As Boolean
        Public LocationFloat As Utils.PointFloat
        Public SizeF As SizeF
        Public Padding As XtraPrinting.PaddingInfo
        Public TextAlignment As XtraPrinting.TextAlignment
        Public ReadOnly StylePriority As New StylePriority
        ''' <summary>
        ''' This is a plain list here; DevExpress uses an XRBindingCollection, whose Add takes an
        ''' XRBinding in the same way.
        ''' </summary>
        Public ReadOnly DataBindings As New List(Of XRBinding)
    End Class

    Public Class XRLabel
        Inherits XRControl
    End Class

    Public Class XRPageInfo
        Inherits XRControl
        Public PageInfo As XtraPrinting.PageInfo = XtraPrinting.PageInfo.NumberOfTotal
        Public Format As String = ""
    End Class

    Public Class Band
        Inherits XRControl
        Public HeightF As Single = 25
        Public ReadOnly Controls As New List(Of XRControl)
    End Class

    Public Class DetailBand
        Inherits Band
        Public ReadOnly SortFields As New List(Of GroupField)
    End Class

    Public Class GroupHeaderBand
        Inherits Band
        Public ReadOnly GroupFields As New List(Of GroupField)
        Public RepeatEveryPage As Boolean
    End Class

    Public Class TopMarginBand
        Inherits Band
    End Class

    Public Class BottomMarginBand
        Inherits Band
    End Class

    Public Class ReportHeaderBand
        Inherits Band
    End Class

    Public Class PageHeaderBand
        Inherits Band
    End Class

End Namespace
