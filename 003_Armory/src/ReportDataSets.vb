Imports System.Data.SqlClient

''' <summary>
''' Base of the hand-written table adapters the reports fill from: a SqlClient connection on
''' My.Settings.SQLConnectionString (callers may set its ConnectionString) and one parameterised query per fill.
''' </summary>
Public MustInherit Class ReportTableAdapter
    Inherits System.ComponentModel.Component

    Public Connection As New SqlConnection(My.Settings.SQLConnectionString)
    Public ClearBeforeFill As Boolean = True

    ''' <summary>Runs sql with values as @p0, @p1, ... into table and returns the rows read.</summary>
    Protected Function FillBy(ByVal table As DataTable, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Using cmd As New SqlCommand(sql, Connection), da As New SqlDataAdapter(cmd)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            If ClearBeforeFill Then table.Clear()
            Return da.Fill(table)
        End Using
    End Function
End Class

''' <summary>Base of the hand-written typed tables: the table name and its columns as name/type pairs.</summary>
Public Class ReportDataTable
    Inherits DataTable

    Public Sub New(ByVal name As String, ByVal ParamArray columns() As Object)
        MyBase.New(name)
        For i As Integer = 0 To columns.Length - 1 Step 2
            Me.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Rows.Count
        End Get
    End Property
End Class
