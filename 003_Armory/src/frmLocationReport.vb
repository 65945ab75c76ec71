''' <summary>
''' Shows an HTML report of assets for a chosen location inside a browser control. On load it reads
''' every asset once into AllAssets and then fills the location list. Choosing a location filters
''' that cached list to assets whose disposition is O and whose checked-out location matches, while
''' Show All passes the whole list unfiltered. Both paths end in CreateLocationReport, which joins
''' the header from BeginningText with one table row per asset, writes the page to a fixed file in
''' the temp folder and points WB at it, so Print prints whatever report was built last.
''' </summary>
Public Class frmLocationReport
    Private AllAssets As List(Of AssetRecord)
    ''' <summary>
    ''' One fixed path, so each new report overwrites the previous file before WB loads it again.
    ''' </summary>
    Private TempFile As String = System.IO.Path.GetTempPath & "LocationReport.html"
    Private Sub frmLocationReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Assets must be loaded first, because setting SelectedIndex in LoadAllLocations
            ' raises SelectedIndexChanged, which filters AllAssets straight away.
            LoadAllAssets()
            LoadAllLocations()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub LoadAllLocations()
        Try
            Dim L As List(Of String) = SysMgr.DBMgr.GetAllLocations
            Dim LE As String
            For Each LE In L
                ' Blank location names are skipped so they never appear as choices.
                If LE <> "" Then Me.cboLocations.Items.Add(LE)
            Next
            ' Selecting the first entry builds the first report without user action; an empty list
            ' leaves the browser blank.
            If Me.cboLocations.Items.Count > 0 Then Me.cboLocations.SelectedIndex = 0
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub LoadAllAssets()
        Try
            Me.AllAssets = SysMgr.DBMgr.GetAllAssets(False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cboLocations_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocations.SelectedIndexChanged
        Dim SelLoc As String = Me.cboLocations.Text
        Dim SelAssets As List(Of AssetRecord) = New List(Of AssetRecord)
        Try
            For Each A As AssetRecord In Me.AllAssets
                ' Both comparisons ignore case, so a selected location of Dock matches a record
                ' stored as DOCK, as long as its disposition is o or O.
                If (A.Disposition.ToUpper = "O") AndAlso (A.CheckedOutLocation.ToUpper = SelLoc.ToUpper) Then
                    SelAssets.Add(A)
                End If
            Next
            CreateLocationReport(SelAssets)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub CreateLocationReport(ByVal AssRecs As List(Of AssetRecord))
        Dim Body As String = ""
        Dim sw As System.IO.StreamWriter = Nothing
        Dim ds As DataSet = Nothing
        Try
            Body = BeginningText()
            For Each e As AssetRecord In AssRecs
                ' Each asset becomes one row of five cells in the same order as the header columns
                ' from BeginningText; type and serial number are shown bold.
                Body = Body & "<tr align=""center""> <td> <b>" & e.Type & "</b></td>"
                Body = Body & "<td> <b>" & e.SerialNumber & "</b></td>"
                Body = Body & "<td>" & e.CheckedOutFor & "</td>"
                ' A record whose CurrentUser is Nothing throws here; the catch shows the message
                ' and no file is written for this report.
                Body = Body & "<td>" & e.CurrentUser.FullName & "</td>"
                Body = Body & "<td>" & e.DateCHeckedOut.ToString & "</td></tr>"
            Next
            ' Closes the table opened by BeginningText and finishes the document.
            Body &= "</TABLE><p><BR><P><BR><p><BR><P><BR></center>"
            Body &= "</DIV></BODY></HTML>"
            sw = New System.IO.StreamWriter(Me.TempFile)
            sw.Write(Body)
            ' The writer is closed before Navigate so the whole page is flushed to disk when WB
            ' reads it.
            sw.Close()
            sw = Nothing
            WB.Navigate(Me.TempFile)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub
    Private Function BeginningText() As String
        Try
            ' Builds the document head and table header row; the title takes the combo's current
            ' text, so a Show All report also carries the selected location's name.
            Dim sRet As String = "<!DOCTYPE html PUBLIC -//W3C//DTD XHTML 1.1//EN http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd>" _
                     & "<html>" _
                     & "<head>" _
                     & "<title> " & Me.cboLocations.Text & ":  Assets By Location</title>" _
                     & "<style type=""text/css"">h1 {font-size:40px;} h1.sansserif{font-family:Arial,Helvetica,sans-serif;}h2 {font-size:30px;} p {font-size:14px;} table.stat th, table.stat td {font-size : 77%;font-family : ""Myriad Web"",Verdana,Helvetica,Arial,sans-serif;background : #efe none; color : #630; }</style>" _
                     & "</head>" _
                     & "<body>" _
                     & "<p>" _
                     & "<table border=""1"" style=""width:100%;font-family: Verdana; border-style: solid; border-color: Black"">" _
                     & "<tr>" _
                     & "<b>" _
                     & "   <th  align=""center"">       Asset Type</th>" _
                     & "    <th align=""center"">        Serial Number</th>" _
                     & "   <th align=""center"">       Checked Out For</th>" _
                     & "    <th align=""center"">      Assigned To</th>" _
                     & "  <th align=""center"">      Date Checked Out</th></b></tr>"

            Return sRet
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        Try
            ' Uses the whole cached list, including assets that are not checked out or are at
            ' other locations.
            CreateLocationReport(Me.AllAssets)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints whatever page WB last loaded.
        Me.WB.Print()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
