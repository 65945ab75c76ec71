' Reads every row of the Assets table through DataAccess and turns each row into an Asset. It
' groups the assets into one Totals object per asset type, in the order each type first appears.
' It then writes an HTML inventory report to a temp file and shows it in the WB browser control,
' which the menu handlers print or save. Totals recounts its assets on every property read, so the
' report reflects the list at the moment the HTML is built.
Imports NapexCommon
Imports System.Data.SqlServerCe
Imports System.IO


Public Class frmInventorySummary

    Dim oDS As DataSet
    Dim DA As DataAccess
    Dim LVI As System.Windows.Forms.ListViewItem
    Dim DBM As DBManager
    ''' <summary>
    ''' Fixed file name in the user's temp folder, so each load of the form overwrites the previous
    ''' report.
    ''' </summary>
    Dim TempFile As String = Path.GetTempPath + "CurrentInventory.html"

    Private Sub frmInventorySummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim strData As String = ""
            Dim oSW As StreamWriter = Nothing
            Dim oDataSet As DataSet = Nothing
            ' The old report is removed before the new one is written.
            If File.Exists(TempFile) Then File.Delete(TempFile)

            DBM = New DBManager

            DA = New DataAccess(DataAccess.enumDBType.MSSQLServer, My.Settings.SQLConnectionString)

            Dim allAssets As New List(Of Asset)
            Dim allTotals As New List(Of Totals)
            Dim found As Boolean = False
            Dim totalToEdit As Totals = Nothing

            'create a list of all the Assets
            oDataSet = DA.ExecuteQuery("Select * from Assets")
            ' One Asset per row, so a table with no rows gives a report with only the header and
            ' signature block.
            For Each oDR As DataRow In oDataSet.Tables(0).Rows
                allAssets.Add(New Asset(oDR))
            Next

            'loop through all the assets and create a different totals class for each assetType
            For Each oAsset As Asset In allAssets

                ' Reset for each asset; otherwise a match left over from the previous asset would
                ' add this one to the wrong group.
                found = False

                'loop through the current totals to see if the assetType is already in it.
                For Each oTotals As Totals In allTotals
                    ' The comparison is exact, but the Asset constructor trims and uppercases
                    ' AssetType, so " pistol" and "PISTOL" fall into the same group.
                    If oTotals.AssetType = oAsset.AssetType Then
                        found = True
                        totalToEdit = oTotals
                        Exit For
                    End If
                Next

                'if the assetType is not already in the list
                'create it and add it to the list
                If Not found Then
                    ' The first asset of a type not yet seen starts a new group that already holds
                    ' that asset.
                    Dim objToad As New Totals
                    objToad.AssetType = oAsset.AssetType
                    objToad.Assets.Add(oAsset)
                    allTotals.Add(objToad)
                Else
                    'if there is already a total for the assetType
                    'add the asset to it
                    totalToEdit.Assets.Add(oAsset)
                End If

            Next

            ' The header sets up two heading rows. After it, each group adds one row, so a row's
            ' cells must stay in the same order as the columns BeginningText defines.
            strData = BeginningText()
            For Each temptotals As Totals In allTotals
                ' Example: three assets of one type, two with Disposition "I" and one "O" checked
                ' out for "DUTY". The row shows "3 / 2" for quantity/inventory, 1 under ISSUED, 2
                ' under ARMORY, and 1 under TOTAL OUT.
                strData += "<tr align=" & Chr(34) & "center" & Chr(34) & "> <td> <b>" & temptotals.AssetType & "</b></td>"
                strData += "<td>" & temptotals.TotalQuantity.ToString & " / " & temptotals.CheckedInTotal & "</td>"
                strData += "<td>" & temptotals.CheckOutDutyTotal.ToString & "</td>"
                strData += "<td>" & temptotals.CheckedInTotal.ToString & "</td>"
                strData += "<td>" & temptotals.CheckedOutTrainingTotal.ToString & "</td>"
                strData += "<td>" & temptotals.OOSTotal.ToString & "</td>"
                strData += "<td>" & temptotals.CheckedOutMiscTotal.ToString & "</td>"
                strData += "<td>" & temptotals.CheckedOutTotal.ToString & "</td></tr>"
            Next


            'add the signature lines
            '----------------------------------------------------------------------------------------------------------------
            strData += "</TABLE>" & "<p><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR><P><BR>"
            ' Date and time come from the local clock when the form loads, not from the data.
            strData = strData & "DATE: " & "<u>" & " &nbsp;&nbsp; " & Now.ToShortDateString & "</u>  "

            strData = strData & "&nbsp;&nbsp;&nbsp; TIME: " & "<u>" & "&nbsp;&nbsp; " & Now.ToShortTimeString & "</u>"
            strData = strData & "&nbsp;&nbsp;&nbsp;" & "TL/ATL SIGNATURE:" & "&nbsp;&nbsp; " & "_______________________________  <p>"
            strData = strData & "DISCREPANCIES:  _____________________________________________________________________ <p>"
            strData = strData & "ACTIONS TAKEN:  _______________________________________  Notification # _____________ <P>"
            strData = strData & "<center>SECURITY SENSITIVE INFORMATION - WITHHOLD UNDER 10CFR 2.390</center>"
            strData = strData & "</DIV></BODY></HTML>"

            ' The file must be written and closed before Navigate, because the browser loads the
            ' report from this path.
            oSW = New StreamWriter(TempFile)
            oSW.Write(strData)
            oSW.Close()
            oSW = Nothing
            WB.Navigate(TempFile)
        Catch ex As Exception
            ' Any failure in querying, grouping or writing shows only the message, and the browser
            ' is not navigated.
            MsgBox(ex.Message)
        Finally
            DA = Nothing
        End Try

    End Sub
    
    ''' <summary>
    ''' Returns the document start and the table header: ITEM, QUANTITY / INVENTORY and TOTAL OUT
    ''' span two rows, and EQUIPMENT LOCATION spans the five columns ISSUED, ARMORY, TRAINING, OOS
    ''' and MISC.
    ''' </summary>
    Private Function BeginningText() As String
        Dim strData As String
        Try
            strData = "<!DOCTYPE html PUBLIC " & Chr(34) & "-//W3C//DTD XHTML 1.1//EN" & Chr(34) & "  " & Chr(34) & "http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd" & Chr(34) & "> " & _
                        "<html xmlns=" & Chr(34) & "http://www.w3.org/1999/xhtml" & Chr(34) & " >" & _
                        "<head> " & _
                        "<title>Equipment Inventory</title>" & _
                        "<style type=" & Chr(34) & "text/css" & Chr(34) & ">" & _
                        ".STYLE1(){height: 28px;} </style></head><body><p>" & _
                        "<table border=" & Chr(34) & "1" & Chr(34) & " style=" & Chr(34) & "width:100%;font-family: Verdana; border-style: solid; border-color: Black" & Chr(34) & ">" & _
                        "<tr><b>   <th rowspan=" & Chr(34) & "2" & Chr(34) & " align=" & Chr(34) & "center" & Chr(34) & ">       ITEM</th>" & _
                        "   <th rowspan=" & Chr(34) & "2" & Chr(34) & " align=" & Chr(34) & "center" & Chr(34) & ">       QUANTITY / INVENTORY</th>" & _
                        "  <th colspan=" & Chr(34) & "5" & Chr(34) & " align=" & Chr(34) & "center" & Chr(34) & ">      EQUIPMENT LOCATION</th>" & _
                        "  <th rowspan=" & Chr(34) & "2" & Chr(34) & " align=" & Chr(34) & "center" & Chr(34) & ">      TOTAL<br />      <span lang=" & Chr(34) & "en-us" & Chr(34) & ">OUT</span></th>" & _
                        "</tr><tr><th align=" & Chr(34) & "center" & Chr(34) & ">   ISSUED</th>" & _
                        "<th>   ARMORY</th><th>   TRAINING</th><th>   OOS</th><th>  MISC </th></b></tr>"
            Return strData
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        ' Prints whatever page WB currently shows, which is the generated report once loading has
        ' succeeded.
        WB.Print()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        WB.ShowSaveAsDialog()
    End Sub
End Class

''' <summary>
''' One inventory item, reduced to the fields the Totals counters read.
''' </summary>
Public Class Asset

    Public AssetType As String
    Public Disposition As String
    Public CheckedOutFor As String
    Public OOS As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Fields are uppercased so the Totals comparisons against uppercase literals match regardless
    ''' of how the data was typed. Only AssetType is also trimmed, so a Disposition stored as "I "
    ''' would not count as checked in. If a column is missing, the error is shown and the remaining
    ''' fields keep their defaults.
    ''' </summary>
    Public Sub New(ByVal oDR As DataRow)
        Try

            Me.AssetType = oDR("AssetType").ToString.Trim.ToUpper
            Me.Disposition = oDR("Disposition").ToString.ToUpper
            Me.CheckedOutFor = oDR("CheckedOutFor").ToString.ToUpper
            Me.OOS = Utilities.anythingToBoolean(oDR("OutOfService").ToString)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
''' <summary>
''' One asset type and its assets. Each count property loops over Assets on every read instead of
''' caching, so adding assets later changes the results.
''' </summary>
Public Class Totals
    Public AssetType As String
    Public Assets As New List(Of Asset)

    ''' <summary>
    ''' Counts assets whose Disposition is exactly "I"; this feeds both the ARMORY column and the
    ''' right side of the quantity cell.
    ''' </summary>
    Public ReadOnly Property CheckedInTotal() As Integer
        Get
            Dim objTotal As Integer = 0
            For Each oAsset As Asset In Me.Assets
                If oAsset.Disposition = "I" Then objTotal += 1
            Next
            Return objTotal
        End Get
    End Property

    ''' <summary>
    ''' Counts every asset with Disposition "O", whatever CheckedOutFor holds, so it can exceed the
    ''' sum of the per-purpose checked-out counts.
    ''' </summary>
    Public ReadOnly Property CheckedOutTotal() As Integer
        Get
            Dim objTotal As Integer = 0
            For Each oAsset As Asset In Me.Assets
                If oAsset.Disposition = "O" Then objTotal += 1
            Next
            Return objTotal

        End Get
    End Property

    ''' <summary>
    ''' Checked-out assets whose CheckedOutFor matches the offsite-repair text exactly.
    ''' </summary>
    Public ReadOnly Property CheckedOutRepairTotal() As Integer
        Get
            Dim objTotal As Integer = 0

            For Each oAsset As Asset In Me.Assets
                If oAsset.Disposition = "O" AndAlso oAsset.CheckedOutFor.ToUpper = "OSR (OFFSITE REPAIR)" Then
                    objTotal += 1
                End If
            Next
            Return objTotal
        End Get

    End Property

    ''' <summary>
    ''' Based on the OutOfService flag, not on Disposition, so an asset can be counted here and also
    ''' as checked in or checked out.
    ''' </summary>
    Public ReadOnly Property OOSTotal() As Integer

        Get
            Dim objTotal As Integer = 0

            For Each oAsset As Asset In Me.Assets
                If oAsset.OOS Then objTotal += 1
            Next
            Return objTotal
        End Get
    End Property

    ''' <summary>
    ''' Checked-out assets whose CheckedOutFor is "DUTY"; shown under ISSUED.
    ''' </summary>
    Public ReadOnly Property CheckOutDutyTotal() As Integer

        Get

            Dim objTotal As Integer = 0

            For Each oAsset As Asset In Me.Assets
                If oAsset.Disposition = "O" AndAlso oAsset.CheckedOutFor.ToUpper = "DUTY" Then
                    objTotal += 1
                End If
            Next
            Return objTotal
        End Get
    End Property

    ''' <summary>
    ''' Checked-out assets whose CheckedOutFor matches the offsite-training text exactly; shown
    ''' under TRAINING.
    ''' </summary>
    Public ReadOnly Property CheckedOutTrainingTotal() As Integer

 
        Get
            Dim objTotal As Integer = 0

            For Each oAsset As Asset In Me.Assets
                If oAsset.Disposition = "O" AndAlso oAsset.CheckedOutFor.ToUpper = "OST (OFFSITE TRAINING)" Then
                    objTotal += 1
                End If
            Next
            Return objTotal
        End Get
    End Property

    ''' <summary>
    ''' Checked-out assets whose CheckedOutFor is the out-of-service text; the report shows this
    ''' under MISC.
    ''' </summary>
    Public ReadOnly Property CheckedOutMiscTotal() As Integer
 
        Get
            Dim objTotal As Integer = 0

            For Each oAsset As Asset In Me.Assets
                If oAsset.Disposition = "O" AndAlso oAsset.CheckedOutFor.ToUpper = "OOS (OUT OF SERVICE)" Then
                    objTotal += 1
                End If
            Next
            Return objTotal
        End Get
    End Property

    ''' <summary>
    ''' Always derived by counting Assets, so the value equals the number of assets added to this
    ''' group.
    ''' </summary>
    Public Property TotalQuantity() As Integer
        Get
            Dim objTotal As Integer = 0
            For Each oAsset As Asset In Me.Assets
                objTotal += 1
            Next
            Return objTotal
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
End Class
