Imports DevExpress.XtraReports.UI

''' <summary>
''' Quarterly and semi-annual inspections grouped by SerialNumber, newest first for each weapon, like
''' rptMthlyAssetInspectionLog; frmDXReports sets DataAdapter.
''' </summary>
Public Class rptQtrSemAssetInspectionLog
    Inherits XtraReport

    Friend WithEvents dsActionLog1 As New Armory.ActionLog

    Public Sub New()
        ' Four columns of 184.5 units each (738 / 4). The detail band is kept from LayoutReport
        ' because its sort is set next.
        Dim detail As DetailBand = LayoutReport(Me, "Quarterly / Semi-Annual Asset Inspection Log", dsActionLog1, "SemiInspLog",
                                                "InspectionDate|Inspection Date|{0:M/d/yyyy}", "InspectionType|Inspection Type", "InspectedById|ID", "Name|Inspected By")
        ' SerialNumber comes first, so InspectionDate orders rows only within one weapon, which
        ' matches the group header's field.
        detail.SortFields.AddRange(New GroupField() {New GroupField("SerialNumber", XRColumnSortOrder.Ascending), New GroupField("InspectionDate", XRColumnSortOrder.Descending)})
        ' RepeatEveryPage reprints the asset line at the top of each page that one weapon's
        ' inspections run onto.
        Dim group As New GroupHeaderBand With {.HeightF = 33.0!, .RepeatEveryPage = True}
        group.GroupFields.Add(New GroupField("SerialNumber", XRColumnSortOrder.Ascending))
        ' The two captions are plain text. The other three labels are bound to the SemiInspLog
        ' serial number, Shift and asset type.
        group.Controls.AddRange(New XRControl() {NewLabel("Asset:", 8.95834!, 10.0!, 63.54166!), NewLabel("", 84.37503!, 10.0!, 179.1667!, "SemiInspLog.SerialNumber"),
                                                 NewLabel("Weapon #:", 292.7083!, 10.0!, 97.91666!), NewLabel("", 394.7917!, 10.0!, 190.625!, "SemiInspLog.Shift"),
                                                 NewLabel("", 589.0416!, 10.0!, 148.9584!, "SemiInspLog.AssetType")})
        Me.Bands.Add(group)
    End Sub
End Class
