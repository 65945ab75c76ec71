''' <summary>
''' Past inventories: each inventory's date, taker and location with the tags it found and their assets.
''' </summary>
Public Class InventoryWithLocation
    Inherits DataSet

    ''' <summary>
    ''' The table has one row per tag found in each inventory, so an inventory's date, taker and
    ''' location repeat on every one of its rows.
    ''' </summary>
    Public ReadOnly PastInventories As New PastInventoriesDataTable

    Public Sub New()
        DataSetName = "InventoryWithLocation"
        Tables.Add(PastInventories)
    End Sub

    Public Class PastInventoriesDataTable
        Inherits ReportDataTable
        Public Sub New()
            MyBase.New("PastInventories", "InventoryID", GetType(String), "InventoryDate", GetType(Date), "InventoriedBy", GetType(String),
                       "Location", GetType(String), "TagID", GetType(String), "AssetType", GetType(String), "SerialNumber", GetType(String))
        End Sub
    End Class
End Class

Namespace InventoryWithLocationTableAdapters
    Public Class PastInventoriesAdapter
        Inherits ReportTableAdapter
        ''' <summary>
        ''' The INNER JOIN drops inventories that have no detail rows. The LEFT JOIN keeps tags that
        ''' have no asset, with AssetType and SerialNumber set to null.
        ''' </summary>
        Private Const SelectSql As String = "SELECT m.InventoryID, m.InventoryDate, m.InventoriedBy, m.Location, d.TagID, a.AssetType, a.SerialNumber " &
            "FROM InventoryMaster m INNER JOIN InventoryDetail d ON d.InventoryID = m.InventoryID LEFT OUTER JOIN Assets a ON a.TagID = d.TagID "

        Public Function Fill(ByVal dataTable As InventoryWithLocation.PastInventoriesDataTable) As Integer
            Return FillBy(dataTable, SelectSql & "ORDER BY m.InventoryDate, a.AssetType, a.SerialNumber")
        End Function

        ''' <summary>The inventory taken at InvDate (to the second, as the inventory list shows it).</summary>
        Public Function FillByInvDate(ByVal dataTable As InventoryWithLocation.PastInventoriesDataTable, ByVal InvDate As Date) As Integer
            ' The one-second window matches a stored time that carries fractions of a second:
            ' InvDate 10:15:30 matches 10:15:30.4 but not 10:15:31.
            Return FillBy(dataTable, SelectSql & "WHERE m.InventoryDate >= @p0 AND m.InventoryDate < @p1 ORDER BY a.AssetType, a.SerialNumber", InvDate, InvDate.AddSeconds(1))
        End Function
    End Class
End Namespace
