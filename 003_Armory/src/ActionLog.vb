''' <summary>
''' The action log and the asset inspection logs (monthly; quarterly and semi-annual) for the reports.
''' </summary>
Public Class ActionLog
    Inherits DataSet

    Public ReadOnly _ActionLog As New ActionLogDataTable
    Public ReadOnly MthlyInspLog As New InspLogDataTable("MthlyInspLog")
    ''' <summary>
    ''' Both inspection tables share the InspLogDataTable layout but get different names, because a
    ''' DataSet cannot hold two tables with the same name.
    ''' </summary>
    Public ReadOnly SemiInspLog As New InspLogDataTable("SemiInspLog")

    Public Sub New()
        DataSetName = "ActionLog"
        ' AddRange sets the table indexes in this order: 0 is the action log, 1 the monthly log
        ' and 2 the semi-annual log.
        Tables.AddRange(New DataTable() {_ActionLog, MthlyInspLog, SemiInspLog})
    End Sub

    Public Class ActionLogDataTable
        Inherits ReportDataTable
        Public Sub New()
            ' These column names must match those ActionLogAdapter selects, because the data
            ' adapter fills columns by name.
            MyBase.New("ActionLog", "TimeStamp", GetType(Date), "UserID", GetType(String), "AssetID", GetType(String), "Action", GetType(String))
        End Sub
    End Class

    ''' <summary>Inspections with the asset's type and weapon number (Shift) and the inspecting user's name.</summary>
    Public Class InspLogDataTable
        Inherits ReportDataTable
        Public Sub New(ByVal name As String)
            ' InspectedById is spelt as the alias in InspLogAdapter.SelectSql, so the
            ' l.InspectedByID column lands here.
            MyBase.New(name, "SerialNumber", GetType(String), "TagID", GetType(String), "AssetType", GetType(String), "Shift", GetType(String),
                       "InspectionType", GetType(String), "InspectionDate", GetType(Date), "InspectedById", GetType(Integer),
                       "FirstName", GetType(String), "LastName", GetType(String))
            ' Name is an expression column computed from the two name columns, not filled by the
            ' query. A null FirstName with LastName "Smith" gives " Smith".
            Columns.Add("Name", GetType(String), "IsNull(FirstName, '') + ' ' + IsNull(LastName, '')")
        End Sub
    End Class
End Class

Namespace ActionLogTableAdapters

    Public Class ActionLogAdapter
        Inherits ReportTableAdapter
        ''' <summary>
        ''' Each fill adds its own WHERE and ORDER BY clauses to this shared SELECT.
        ''' </summary>
        Private Const SelectSql As String = "SELECT TimeStamp, UserID, AssetID, Action FROM ActionLog"

        Public Function Fill(ByVal dataTable As ActionLog.ActionLogDataTable) As Integer
            Return FillBy(dataTable, SelectSql & " ORDER BY TimeStamp")
        End Function

        ''' <summary>Rows from FromDate up to, not including, ToDate.</summary>
        Public Function FillByDate(ByVal dataTable As ActionLog.ActionLogDataTable, ByVal FromDate As Date, ByVal ToDate As Date) As Integer
            ' The range includes FromDate and excludes ToDate. Passing midnight of one day and
            ' midnight of the next returns that whole day, and back-to-back ranges never count a
            ' row twice.
            Return FillBy(dataTable, SelectSql & " WHERE TimeStamp >= @p0 AND TimeStamp < @p1 ORDER BY TimeStamp", FromDate, ToDate)
        End Function
    End Class

    Public MustInherit Class InspLogAdapter
        Inherits ReportTableAdapter
        ''' <summary>
        ''' The outer joins keep log rows whose tag has no asset or whose inspector has no user,
        ''' with nulls in those columns. The trailing space lets subclasses append their WHERE
        ''' clause directly.
        ''' </summary>
        Protected Const SelectSql As String = "SELECT l.SerialNumber, l.TagID, a.AssetType, a.Shift, l.InspectionType, l.InspectionDate, l.InspectedByID AS InspectedById, u.FirstName, u.LastName " &
            "FROM AssetInspectionLog l LEFT OUTER JOIN Assets a ON a.TagID = l.TagID LEFT OUTER JOIN Users u ON u._ID = l.InspectedByID "
    End Class

    Public Class taMthlyInspLog
        Inherits InspLogAdapter
        Public Function Fill(ByVal dataTable As ActionLog.InspLogDataTable) As Integer
            ' Only rows whose InspectionType equals the string passed as @p0 are read.
            Return FillBy(dataTable, SelectSql & "WHERE l.InspectionType = @p0", "MONTHLY")
        End Function
    End Class

    Public Class taSemiInspLog
        Inherits InspLogAdapter
        Public Function Fill(ByVal dataTable As ActionLog.InspLogDataTable) As Integer
            ' Quarterly and semi-annual inspections go into the same table.
            Return FillBy(dataTable, SelectSql & "WHERE l.InspectionType IN (@p0, @p1)", "QUARTERLY", "SEMIANNUAL")
        End Function
    End Class

End Namespace
