''' <summary>
''' Lays out the Assets table of the CheckedOutAssets data set in seven columns of about 105.4 units
''' (738 / 7), showing who holds each asset, what for and where, with DateOut printed as M/d/yyyy.
''' </summary>
Public Class rptCheckedOutAssets
    Inherits DevExpress.XtraReports.UI.XtraReport

    Friend WithEvents CheckedOutAssets1 As New Armory.CheckedOutAssets
    Friend WithEvents AssetsAdapterCO As New Armory.CheckedOutAssetsTableAdapters.AssetsAdapter

    Public Sub New()
        LayoutReport(Me, "Checked Out Assets", CheckedOutAssets1, "Assets", "AssetType|Asset Type", "SerialNumber|Serial Number", "Shift|Weapon #",
                     "CurrentUser|Checked Out To", "CheckedOutFor|For", "CheckedOutLocation|Location", "DateOut|Date Out|{0:M/d/yyyy}")
        Me.DataAdapter = Me.AssetsAdapterCO
    End Sub
End Class
