''' <summary>
''' Lays out the Assets table of the Assets data set in eight columns of 92.25 units (738 / 8), with
''' DateOut printed as M/d/yyyy and the adapter set as the report's DataAdapter.
''' </summary>
Public Class rptAssets
    Inherits DevExpress.XtraReports.UI.XtraReport

    Friend WithEvents Assets1 As New Armory.Assets
    Friend WithEvents AssetsAdapter1 As New Armory.AssetsTableAdapters.AssetsAdapter

    Public Sub New()
        LayoutReport(Me, "All Assets", Assets1, "Assets", "AssetType|Asset Type", "SerialNumber|Serial Number", "Shift|Weapon #", "TagID|Tag ID",
                     "Disposition|Disp.", "CurrentUser|Current User", "CheckedOutLocation|Location", "DateOut|Date Out|{0:M/d/yyyy}")
        Me.DataAdapter = Me.AssetsAdapter1
    End Sub
End Class
