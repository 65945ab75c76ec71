''' <summary>
''' Lays out the Assets table of the CheckedInAssets data set in six columns of 123 units (738 / 6),
''' ending with the last user and DateIn printed as M/d/yyyy.
''' </summary>
Public Class rptCheckedInAssets
    Inherits DevExpress.XtraReports.UI.XtraReport

    Friend WithEvents CheckedInAssets1 As New Armory.CheckedInAssets
    Friend WithEvents AssetsAdapter1 As New Armory.CheckedInAssetsTableAdapters.AssetsAdapter

    Public Sub New()
        LayoutReport(Me, "Checked In Assets", CheckedInAssets1, "Assets", "AssetType|Asset Type", "SerialNumber|Serial Number", "Shift|Weapon #",
                     "TagID|Tag ID", "LastUser|Last User", "DateIn|Date In|{0:M/d/yyyy}")
        Me.DataAdapter = Me.AssetsAdapter1
    End Sub
End Class
