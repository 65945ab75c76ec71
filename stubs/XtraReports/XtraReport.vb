' A stand-in for the DevExpress XtraReport renderer (DevExpress is not available here): it fills the report's data
' source through its DataAdapter, sorts and groups the rows as the bands say, repeats each band with its labels' bound
' values formatted by their format strings, breaks the bands into pages, fills page info, and shows the pages as text.
Imports System.ComponentModel

Namespace XtraReports.UI

    Public Class XtraReport
        Inherits Component
        Implements ISupportInitialize

        ''' <summary>Letter paper height and one text column, in hundredths of an inch.</summary>
        Private Const PageHeight As Single = 1100
        Private Const UnitsPerChar As Single = 7

        Public ReadOnly Bands As New List(Of Band)
        Public ReadOnly FormattingRuleSheet As New List(Of FormattingRule)
        Public DataAdapter As Object
        Public DataSource As Object
        Public DataMember As String = ""
        Public Margins As New Printing.Margins(100, 100, 100, 100)
        Public ScriptLanguage As ScriptLanguage
        Public Version As String = ""

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Builds the document and shows its pages in a modal preview window.</summary>
        Public Sub ShowPreviewDialog()
            ' DevExpress opens its print preview with drawn pages; this stub instead shows a
            ' monospaced text rendering in a read-only TextBox, with pages split by rows of '='.
            Dim doc As String = CreateDocumentText()
            Using frm As New Form, txt As New TextBox
                frm.Text = "Print Preview"
                frm.Size = New Size(900, 700)
                txt.Multiline = True
                txt.ReadOnly = True
                txt.WordWrap = False
                txt.ScrollBars = ScrollBars.Both
                txt.Font = New Font(FontFamily.GenericMonospace, 9)
                txt.Dock = DockStyle.Fill
                txt.Text = doc
                frm.Controls.Add(txt)
                frm.ShowDialog()
            End Using
        End Sub

        ''' <summary>Builds the document (filling the data source first when DataAdapter is set) and returns its pages as text.</summary>
        Public Function CreateDocumentText() As String
            Dim table As DataTable = ReportTable()
            ' As in DevExpress, a set DataAdapter fills the data source before the document is
            ' built, but here it fills only the one table that ReportTable resolves.
            If DataAdapter IsNot Nothing AndAlso table IsNot Nothing Then DataAdapter.Fill(table)

            Dim groups As List(Of GroupHeaderBand) = Bands.OfType(Of GroupHeaderBand)().ToList
            Dim detail As DetailBand = Bands.OfType(Of DetailBand)().FirstOrDefault
            Dim sortFields As New List(Of GroupField)
            For Each g As GroupHeaderBand In groups
                sortFields.AddRange(g.GroupFields)
            Next
            If detail IsNot Nothing Then sortFields.AddRange(detail.SortFields)
            Dim sort As String = String.Join(", ", sortFields.Where(Function(f) f.SortOrder <> XRColumnSortOrder.None).Select(
                Function(f) "[" & f.FieldName & "]" & If(f.SortOrder = XRColumnSortOrder.Descending, " DESC", " ASC")))
            Dim rows As DataRow() = If(table Is Nothing, New DataRow() {}, If(sort = "", table.Rows.Cast(Of DataRow).ToArray, table.Select("", sort)))

            ' The bands in document order, each with the row it shows.
            Dim items As New List(Of KeyValuePair(Of Band, DataRow))
            Dim header As Band = Bands.OfType(Of ReportHeaderBand)().FirstOrDefault
            If header IsNot Nothing Then items.Add(New KeyValuePair(Of Band, DataRow)(header, rows.FirstOrDefault))
            Dim keys(groups.Count) As String
            For Each r As DataRow In rows
                Dim changed As Boolean = r Is rows(0)
                For i As Integer = 0 To groups.Count - 1
                    Dim key As String = String.Join(vbTab, groups(i).GroupFields.Select(Function(f) r(f.FieldName).ToString))
                    If changed OrElse key <> keys(i) Then
                        changed = True
                        keys(i) = key
                        items.Add(New KeyValuePair(Of Band, DataRow)(groups(i), r))
                    End If
                Next
                If detail IsNot Nothing Then items.Add(New KeyValuePair(Of Band, DataRow)(detail, r))
            Next

            ' Pages: each starts with the page header and the current group headers that repeat on every page.
            Dim pageHeader As Band = Bands.OfType(Of PageHeaderBand)().FirstOrDefault
            ' DevExpress takes the page size from the report's paper settings; here the page is
            ' fixed at 1100 units less the top and bottom margins. The default 100/100 margins
            ' leave 900 units, room for 36 bands of the default height of 25.
            Dim room As Single = PageHeight - Margins.Top - Margins.Bottom
            Dim pages As New List(Of List(Of KeyValuePair(Of Band, DataRow)))
            Dim page As List(Of KeyValuePair(Of Band, DataRow)) = Nothing
            Dim used As Single, pageStart As Integer
            Dim current As New Dictionary(Of Band, DataRow)
            For Each it As KeyValuePair(Of Band, DataRow) In items
                If page Is Nothing OrElse (used + it.Key.HeightF > room AndAlso page.Count > pageStart) Then
                    page = New List(Of KeyValuePair(Of Band, DataRow))
                    pages.Add(page)
                    ' The report header comes before the first page header.
                    If TypeOf it.Key Is ReportHeaderBand Then page.Add(it)
                    If pageHeader IsNot Nothing Then page.Add(New KeyValuePair(Of Band, DataRow)(pageHeader, it.Value))
                    For Each g As GroupHeaderBand In groups
                        If g Is it.Key Then Exit For
                        If g.RepeatEveryPage AndAlso current.ContainsKey(g) Then page.Add(New KeyValuePair(Of Band, DataRow)(g, current(g)))
                    Next
                    pageStart = page.Count
                End If
                If page.Count = 0 OrElse page(0).Key IsNot it.Key Then page.Add(it)
                used = page.Sum(Function(p) p.Key.HeightF)
                current(it.Key) = it.Value
            Next
            If pages.Count = 0 Then
                pages.Add(New List(Of KeyValuePair(Of Band, DataRow)))
                If pageHeader IsNot Nothing Then pages(0).Add(New KeyValuePair(Of Band, DataRow)(pageHeader, Nothing))
            End If

            Dim sb As New Text.StringBuilder
            For p As Integer = 0 To pages.Count - 1
                If p > 0 Then sb.AppendLine(New String("="c, 100))
                RenderBand(sb, Bands.OfType(Of TopMarginBand)().FirstOrDefault, Nothing, p + 1, pages.Count)
                For Each it As KeyValuePair(Of Band, DataRow) In pages(p)
                    RenderBand(sb, it.Key, it.Value, p + 1, pages.Count)
                Next
                RenderBand(sb, Bands.OfType(Of BottomMarginBand)().FirstOrDefault, Nothing, p + 1, pages.Count)
            Next
            Return sb.ToString
        End Function

        Private Function ReportTable() As DataTable
            If TypeOf DataSource Is DataTable Then Return DataSource
            Dim ds As DataSet = TryCast(DataSource, DataSet)
            If ds Is Nothing Then Return Nothing
            If DataMember <> "" Then Return ds.Tables(DataMember)
            Return ds.Tables.Cast(Of DataTable)().FirstOrDefault
        End Function

        ''' <summary>One text line per row of controls (by their top), each control at the column of its left edge.</summary>
        Private Sub RenderBand(ByVal sb As Text.StringBuilder, ByVal band As Band, ByVal row As DataRow, ByVal page As Integer, ByVal pageCount As Integer)
            If band Is Nothing Then Exit Sub
            Dim lines As New SortedDictionary(Of Integer, Text.StringBuilder)
            For Each c As XRControl In band.Controls.OrderBy(Function(x) x.LocationFloat.X)
                ' DevExpress draws controls at their exact positions. Here, controls whose Y falls
                ' in the same 20-unit slice share one text line, and X/7 gives the column: X=140
                ' starts at column 20. A control that would overlap the text before it follows
                ' after one space.
                Dim key As Integer = CInt(Math.Floor(c.LocationFloat.Y / 20))
                If Not lines.ContainsKey(key) Then lines(key) = New Text.StringBuilder
                Dim line As Text.StringBuilder = lines(key)
                Dim col As Integer = CInt(c.LocationFloat.X / UnitsPerChar)
                If line.Length < col Then
                    line.Append(" "c, col - line.Length)
                ElseIf line.Length > 0 Then
                    line.Append(" "c)
                End If
                line.Append(TextOf(c, row, page, pageCount))
            Next
            For Each line As Text.StringBuilder In lines.Values
                sb.AppendLine(line.ToString.TrimEnd)
            Next
        End Sub

        Private Function TextOf(ByVal c As XRControl, ByVal row As DataRow, ByVal page As Integer, ByVal pageCount As Integer) As String
            Dim info As XRPageInfo = TryCast(c, XRPageInfo)
            If info IsNot Nothing Then
                Select Case info.PageInfo
                    Case XtraPrinting.PageInfo.DateTime
                        Return If(info.Format = "", Now.ToString, String.Format(info.Format, Now))
                    Case XtraPrinting.PageInfo.Number
                        Return String.Format(If(info.Format = "", "{0}", info.Format), page)
                    Case XtraPrinting.PageInfo.NumberOfTotal
                        Return String.Format(If(info.Format = "", "{0} / {1}", info.Format), page, pageCount)
                End Select
            End If
            Dim binding As XRBinding = c.DataBindings.FirstOrDefault(Function(b) b.PropertyName = "Text")
            If binding Is Nothing Then Return c.Text
            If row Is Nothing Then Return ""
            Dim value As Object = row(binding.DataMember.Substring(binding.DataMember.LastIndexOf("."c) + 1))
            If IsDBNull(value) Then Return ""
            Return If(String.IsNullOrEmpty(binding.FormatString), value.ToString, String.Format(binding.FormatString, value))
        End Function

    End Class

End Namespace
