''' <summary>
''' The employees for the All Employees report.
''' </summary>
Public Class Employees
    Inherits DataSet

    Public ReadOnly _Employees As New EmployeesDataTable

    Public Sub New()
        DataSetName = "Employees"
        ' The data set holds just this one table.
        Tables.Add(_Employees)
    End Sub

    Public Class EmployeesDataTable
        Inherits ReportDataTable
        Public Sub New()
            ' These names must match the columns EmployeesAdapter selects, because the adapter
            ' fills columns by name.
            MyBase.New("Employees", "_ID", GetType(Integer), "EmployeeID", GetType(String), "LastName", GetType(String), "FirstName", GetType(String),
                       "TagID", GetType(String), "Shift", GetType(String), "HandGunSerialNumber", GetType(String),
                       "FireArmsInstructor", GetType(Boolean), "Supervisor", GetType(Boolean))
        End Sub
    End Class
End Class

Namespace EmployeesTableAdapters
    Public Class EmployeesAdapter
        Inherits ReportTableAdapter
        Public Function Fill(ByVal dataTable As Employees.EmployeesDataTable) As Integer
            ' There is no filter, so every employee row is read, sorted by last name and then
            ' first name.
            Return FillBy(dataTable, "SELECT _ID, EmployeeID, LastName, FirstName, TagID, Shift, HandGunSerialNumber, FireArmsInstructor, Supervisor FROM Employees ORDER BY LastName, FirstName")
        End Function
    End Class
End Namespace
