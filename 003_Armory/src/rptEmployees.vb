''' <summary>
''' Lays out the Employees table of the Employees data set in eight columns of 92.25 units (738 /
''' 8), from employee ID to instructor and supervisor, with its adapter as the DataAdapter.
''' </summary>
Public Class rptEmployees
    Inherits DevExpress.XtraReports.UI.XtraReport

    Friend WithEvents Employees1 As New Armory.Employees
    Friend WithEvents EmployeesAdapter1 As New Armory.EmployeesTableAdapters.EmployeesAdapter

    Public Sub New()
        LayoutReport(Me, "All Employees", Employees1, "Employees", "EmployeeID|Employee ID", "LastName|Last Name", "FirstName|First Name",
                     "Shift|Shift", "TagID|Tag ID", "HandGunSerialNumber|Handgun S/N", "FireArmsInstructor|Instructor", "Supervisor|Supervisor")
        Me.DataAdapter = Me.EmployeesAdapter1
    End Sub
End Class
