Imports DevExpress.Utils
Imports DevExpress.XtraReports.UI

''' <summary>
''' Lays out the list reports like rptMthlyAssetInspectionLog: the title in the report header, column captions in the
''' page header, one detail row of labels bound to the columns, and print date and page numbers in the bottom margin.
''' </summary>
Friend Module rptLayout

    ''' <summary>Each column is "Field|Caption" or "Field|Caption|Format". Returns the detail band.</summary>
    Friend Function LayoutReport(ByVal rpt As XtraReport, ByVal title As String, ByVal ds As DataSet, ByVal member As String, ByVal ParamArray columns() As String) As DetailBand
        Dim header As New ReportHeaderBand With {.HeightF = 61.45833!}
        Dim titleLabel As XRLabel = NewLabel(title, 6.0!, 6.0!, 700.0!)
        titleLabel.Font = New Font("Tahoma", 24.0!, FontStyle.Bold)
        titleLabel.ForeColor = Color.Teal
        header.Controls.Add(titleLabel)
        Dim pageHeader As New PageHeaderBand With {.HeightF = 33.0!}
        Dim detail As New DetailBand With {.HeightF = 27.08333!}
        Dim width As Single = 738.0! / columns.Length
        For i As Integer = 0 To columns.Length - 1
            Dim part() As String = columns(i).Split("|"c)
            Dim caption As XRLabel = NewLabel(part(1), i * width, 5.0!, width)
            caption.Font = New Font("Arial", 10.0!, FontStyle.Bold)
            pageHeader.Controls.Add(caption)
            detail.Controls.Add(NewLabel("", i * width, 0.0!, width, member & "." & part(0), If(part.Length > 2, part(2), "")))
        Next
        Dim bottom As New BottomMarginBand
        bottom.Controls.Add(New XRPageInfo With {.PageInfo = DevExpress.XtraPrinting.PageInfo.DateTime, .LocationFloat = New PointFloat(0.0!, 10.0!), .SizeF = New SizeF(234.875!, 23.0!)})
        bottom.Controls.Add(New XRPageInfo With {.Format = "Page {0} of {1}", .LocationFloat = New PointFloat(468.125!, 10.0!), .SizeF = New SizeF(259.875!, 23.0!),
                                                 .TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopRight})
        rpt.Bands.AddRange(New Band() {detail, New TopMarginBand, bottom, header, pageHeader})
        rpt.DataMember = member
        rpt.DataSource = ds
        rpt.Margins = New System.Drawing.Printing.Margins(56, 56, 100, 100)
        Return detail
    End Function

    ''' <summary>A label showing text, or the bound data member formatted by format when one is given.</summary>
    Friend Function NewLabel(ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, Optional ByVal dataMember As String = Nothing, Optional ByVal format As String = "") As XRLabel
        Dim lbl As New XRLabel With {.Text = text, .Font = New Font("Arial", 10.0!), .LocationFloat = New PointFloat(x, y), .SizeF = New SizeF(width, 23.0!),
                                     .Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)}
        If dataMember IsNot Nothing Then lbl.DataBindings.Add(New XRBinding("Text", Nothing, dataMember, format))
        Return lbl
    End Function

End Module
