Imports System.Data.SqlServerCe
Imports NapexCommon
Imports RenleTro
Imports DevExpress.XtraReports.UI


''' <summary>
''' Lists tagged assets and employees on two tabs. Every user can open a record through View;
''' create, edit and delete are shown only to administrators.
''' </summary>
Public Class frmTagAssociation
    Dim CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' Both list views share this one sorter, so the column and direction chosen on one tab carry
    ''' over to the other tab's next sort.
    ''' </summary>
    Dim lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' Stays 0 unless the caller sets SecUserId before an action; only the asset forms receive it.
    ''' </summary>
    Private mSecUserId As Integer = 0

#Region "Assets Tab"
    Private Sub frmTagAssociation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Public Property SecUserId As Integer
        Get
            Return mSecUserId
        End Get
        Set(value As Integer)
            mSecUserId = value
        End Set
    End Property

    Private Sub frmTagAssociation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            If Globals.WORKING_DISCONNECTED Then
                Me.Text = "Tag Association - Diconnected"
            Else
                Me.Text = "Tag Association"
            End If

            Call LoadAssets()
            Call LoadEmployees()

            ' Both ColumnClick handlers read this sorter, so it must be assigned before either
            ' list can be clicked.
            lvwColumnSorter = New ListViewColumnSorter()

            ' Assign the ListView to the column sorter.
            lvAssets.ListViewItemSorter = lvwColumnSorter
            lvEmployees.ListViewItemSorter = lvwColumnSorter

            ' Hiding as well as disabling keeps non-admins from seeing the actions at all. The
            ' View buttons stay visible because they share the edit handlers and pass IsAdmin to
            ' the edit forms.
            btnDeleteAsset.Enabled = Globals.UserSec.CurrentUser.IsAdmin
            btnDeleteAsset.Visible = Globals.UserSec.CurrentUser.IsAdmin

            btnDeleteEmployee.Enabled = Globals.UserSec.CurrentUser.IsAdmin
            btnDeleteEmployee.Visible = Globals.UserSec.CurrentUser.IsAdmin

            btnEditAsset.Enabled = Globals.UserSec.CurrentUser.IsAdmin
            btnEditAsset.Visible = Globals.UserSec.CurrentUser.IsAdmin

            btnEditEmployee.Enabled = Globals.UserSec.CurrentUser.IsAdmin
            btnEditEmployee.Visible = Globals.UserSec.CurrentUser.IsAdmin

            btnNewAsset.Enabled = Globals.UserSec.CurrentUser.IsAdmin
            btnNewAsset.Visible = Globals.UserSec.CurrentUser.IsAdmin

            btnNewEmployee.Enabled = Globals.UserSec.CurrentUser.IsAdmin
            btnNewEmployee.Visible = Globals.UserSec.CurrentUser.IsAdmin

        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.ERROR, "Error loading tag association", Utilities.getFullErrorMessage(ex))
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Private Sub LoadEmployees()
        Try
            lvEmployees.Items.Clear()

            Dim EmployeeCol As List(Of EmployeeRecord) = Globals.sysMgr.DBMgr.GetAllEmployees

            ' A Nothing result leaves the list empty and the label reads "0 Employee Records".
            If EmployeeCol IsNot Nothing Then
                For Each Emp In EmployeeCol
                    lvEmployees.Items.Add(CreateListViewItemFromEmployeeRecord(Emp))
                Next
            End If

            ' Replaces the designer placeholder text on this label.
            lblEmployeeCount.Text = lvEmployees.Items.Count.ToString & " Employee Records"
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.ERROR, "Error loading employees in Tag Association", Utilities.getFullErrorMessage(ex))
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub LoadAssets()
        Try
            lvAssets.Items.Clear()

            Dim AssetCol As List(Of AssetRecord) = Globals.sysMgr.DBMgr.GetAllAssets(True)

            If AssetCol IsNot Nothing Then
                For Each Asset In AssetCol
                    lvAssets.Items.Add(CreateListViewItemFromAssetRecord(Asset))
                Next
            End If

            lblAssetCount.Text = lvAssets.Items.Count.ToString & " Asset Records"
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.ERROR, "Error loading assets in Tag Association", Utilities.getFullErrorMessage(ex))
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Function CreateListViewItemFromAssetRecord(ByVal AssRec As AssetRecord) As ListViewItem
        Dim itemAsset As ListViewItem = Nothing

        Try
            ' VB array bounds are inclusive, so (7) gives eight cells, one per lvAssets column in
            ' the order they were added; Shift fills the "Weapon #" column.
            Dim listViewArr(7) As String

            listViewArr(0) = AssRec.TagID
            listViewArr(1) = AssRec.SerialNumber
            listViewArr(2) = AssRec.Shift
            listViewArr(3) = AssRec.Type
            listViewArr(4) = AssRec.Disposition
            listViewArr(5) = AssRec.InspectionDate1
            listViewArr(6) = AssRec.InspectionDate2
            listViewArr(7) = AssRec.InspectionDate3

            itemAsset = New ListViewItem(listViewArr)
            ' Delete and selection read the record back from Tag, so every item must carry its
            ' AssetRecord.
            itemAsset.Tag = AssRec

            Return itemAsset
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ERROR, "Error Creating ListViewItem:  {0}", ex.Message)
        Finally
            CreateListViewItemFromAssetRecord = itemAsset
        End Try
    End Function

    Private Function CreateListViewItemFromEmployeeRecord(ByVal EmpRec As EmployeeRecord) As ListViewItem
        Dim ItemEmp As ListViewItem = Nothing

        Try
            ' Four cells, in lvEmployees column order: TagID, first name, last name, shift.
            Dim listViewArr(3) As String

            listViewArr(0) = EmpRec.TagID
            listViewArr(1) = EmpRec.FirstName
            listViewArr(2) = EmpRec.LastName
            listViewArr(3) = EmpRec.Shift

            ItemEmp = New ListViewItem(listViewArr)
            ' Firearms instructors are marked by navy text only; nothing else sets ForeColor.
            If EmpRec.FirearmsInstructor Then
                ItemEmp.ForeColor = Color.Navy
            End If
            ItemEmp.Tag = EmpRec

            Return ItemEmp
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ERROR, "Error Creating ListViewItem:  {0}", ex.Message)
            ' Rethrown so the failure reaches the catch in LoadEmployees, which stops filling the
            ' rest of the list.
            Throw ex
        Finally
            CreateListViewItemFromEmployeeRecord = ItemEmp
        End Try
    End Function

    Private Sub btnNewAsset_Click(sender As Object, e As EventArgs) Handles btnNewAsset.Click
        Try
            Dim frm As New frmEditAsset()
            Using frm
                frm.SecUserId = mSecUserId
                frm.IsAdmin = Globals.UserSec.CurrentUser.IsAdmin

                If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Call Me.LoadAssets()
                End If
            End Using

            Call Me.LoadAssets()
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ERROR, "Error closing new asset form:  {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnEditAsset_Click(sender As Object, e As EventArgs) Handles btnEditAsset.Click, btnViewAsset.Click
        Dim btn As Button = CType(sender, Button)
        Try
            If lvAssets.SelectedItems.Count = 1 Then
                ' Opens Globals.sysMgr.CurrentAsset, which is set by the selection handler, not
                ' read from SelectedItems here. With no single selection, nothing opens.
                Dim frm As New frmEditAsset(Globals.sysMgr.CurrentAsset)
                Using frm
                    frm.SecUserId = mSecUserId
                    frm.IsAdmin = Globals.UserSec.CurrentUser.IsAdmin
                    If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                    End If
                End Using
                Call LoadAssets()
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ERROR, "Error in Edit Asset form:  {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub lvAssets_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvAssets.ColumnClick

        ' Determine if the clicked column is already the column that is 
        ' being sorted.
        If (e.Column = lvwColumnSorter.SortColumn) Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        lvAssets.Sort()
    End Sub

    Private Sub lvAssets_DoubleClick(sender As Object, e As EventArgs) Handles lvAssets.DoubleClick
        ' Passes Nothing as sender, so the edit handler must not depend on which button raised it.
        Call Me.btnEditAsset_Click(Nothing, Nothing)
    End Sub

    Private Sub btnDeleteAsset_Click(sender As Object, e As EventArgs) Handles btnDeleteAsset.Click
        Try
            If lvAssets.SelectedItems.Count = 1 Then
                ' Takes the record from the selected item again rather than trusting CurrentAsset.
                Globals.sysMgr.CurrentAsset = lvAssets.SelectedItems(0).Tag
                ' On a False result the list is not reloaded and the row stays.
                If Globals.sysMgr.DBMgr.DeleteAssetByID(Globals.sysMgr.CurrentAsset.AssetID) Then
                    LoadAssets()
                Else
                    MsgBox("Error Deleting asset")
                End If
            Else
                MsgBox("You must select ONE asset to delete")
            End If
        Catch ex As Exception
            ' Failures here are only logged; the user sees no message.
            Logger.AppLogger.LogMsg(Logger.LogLevel.ERROR, "Error while deleting asset", Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub lvAssets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAssets.SelectedIndexChanged
        If lvAssets.SelectedItems.Count = 1 Then
            Globals.sysMgr.CurrentAsset = lvAssets.SelectedItems(0).Tag
        End If
    End Sub
#End Region

#Region "Employee Tab"

    Private Sub btnExitEmployee_Click(sender As Object, e As EventArgs) Handles btnExitEmployee.Click
        Me.Close()
    End Sub

    Private Sub btnNewEmployee_Click(sender As Object, e As EventArgs) Handles btnNewEmployee.Click
        Try
            Dim frm As New frmEditEmployee
            Using frm
                frm.IsAdmin = Globals.UserSec.CurrentUser.IsAdmin
                If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                End If
            End Using
            Call LoadEmployees()
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ERROR, "Error closing new asset form:  {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnEditEmployee_Click(sender As Object, e As EventArgs) Handles btnEditEmployee.Click, btnViewEmployee.Click
        Try
            If lvEmployees.SelectedItems.Count = 1 Then
                ' Uses the employee held by Globals.sysMgr.CurrentEmployee, kept in step by
                ' lvEmployees_SelectedIndexChanged.
                Dim frm As New frmEditEmployee(Globals.sysMgr.CurrentEmployee)
                Using frm
                    frm.IsAdmin = Globals.UserSec.CurrentUser.IsAdmin
                    If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                    End If
                End Using
                ' Reloads whatever the dialog returned, which clears the selection.
                Call LoadEmployees()
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ERROR, "Error in Edit Asset form:  {0}", ex.Message)
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnDeleteEmployee_Click(sender As Object, e As EventArgs) Handles btnDeleteEmployee.Click
        Try
            If lvEmployees.SelectedItems.Count = 1 Then
                ' Deletes by DB_ID of the record stored in the selected item's Tag.
                Globals.sysMgr.CurrentEmployee = lvEmployees.SelectedItems(0).Tag
                If Globals.sysMgr.DBMgr.DeleteEmployeeById(Globals.sysMgr.CurrentEmployee.DB_ID) Then
                    LoadEmployees()
                Else
                    MsgBox("Error Deleting employee")
                End If
            Else
                MsgBox("You must select ONE employee to delete")
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.ERROR, "Error deleting employee", Utilities.getFullErrorMessage(ex))
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Since the sorter is shared, a column index already sorted on the asset tab is reversed here
    ''' on its first click, not set to ascending.
    ''' </summary>
    Private Sub lvEmployees_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvEmployees.ColumnClick

        ' Determine if the clicked column is already the column that is 
        ' being sorted.
        If (e.Column = lvwColumnSorter.SortColumn) Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        lvEmployees.Sort()
    End Sub

    Private Sub lvEmployees_DoubleClick(sender As Object, e As EventArgs) Handles lvEmployees.DoubleClick
        Call Me.btnEditEmployee_Click(Nothing, Nothing)
    End Sub

    Private Sub lvEmployees_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvEmployees.SelectedIndexChanged
        Try
            If lvEmployees.SelectedItems.Count = 1 Then
                Globals.sysMgr.CurrentEmployee = lvEmployees.SelectedItems(0).Tag
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Read A Tag - only by developers"
    ''' <summary>
    ''' Both Read A Tag buttons start hidden in the designer, and nothing in this form shows them.
    ''' </summary>
    Private Sub btnReadTag_Click(sender As Object, e As EventArgs) Handles btnReadTag.Click
        Dim frm As New frmReadTag
        frm.ShowDialog()
    End Sub


    Private Sub btnReadTag2_Click(sender As Object, e As EventArgs) Handles btnReadTag2.Click
        Dim frm As New frmReadTag
        frm.ShowDialog()
    End Sub
#End Region
End Class
