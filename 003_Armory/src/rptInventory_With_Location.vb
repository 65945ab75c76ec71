''' <summary>
''' Filled by its caller (all inventories, or the one taken at a date) before the preview.
''' </summary>
Public Class rptInventory_With_Location
    Inherits DevExpress.XtraReports.UI.XtraReport

    Friend WithEvents InventoryWithLocation1 As New Armory.InventoryWithLocation
    Friend WithEvents PastInventoriesAdapter1 As New Armory.InventoryWithLocationTableAdapters.PastInventoriesAdapter

    Public Sub New()
        LayoutReport(Me, "Inventories With Location", InventoryWithLocation1, "PastInventories", "InventoryDate|Inventory Date", "InventoriedBy|Taken By",
                     "Location|Location", "AssetType|Asset Type", "SerialNumber|Serial Number", "TagID|Tag ID")
    End Sub
End Class
