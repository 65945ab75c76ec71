<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rptMthlyAssetInspectionLog
    Inherits DevExpress.XtraReports.UI.XtraReport

    'Report overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Report Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Report Designer
    'It can be modified using the Report Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Detail = New DevExpress.XtraReports.UI.DetailBand
        Me.XrLabel8 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel7 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel6 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel5 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrlbltxtInspectedBy = New DevExpress.XtraReports.UI.XRLabel
        Me.XrlbltxtInspectionType = New DevExpress.XtraReports.UI.XRLabel
        Me.XrlbltxtInspectionDate = New DevExpress.XtraReports.UI.XRLabel
        Me.TopMargin = New DevExpress.XtraReports.UI.TopMarginBand
        Me.BottomMargin = New DevExpress.XtraReports.UI.BottomMarginBand
        Me.XrPageInfo1 = New DevExpress.XtraReports.UI.XRPageInfo
        Me.XrPageInfo2 = New DevExpress.XtraReports.UI.XRPageInfo
        Me.dsActionLog1 = New Armory.ActionLog
        Me.ReportHeader = New DevExpress.XtraReports.UI.ReportHeaderBand
        Me.XrlblAssetInspectionLog = New DevExpress.XtraReports.UI.XRLabel
        Me.PageHeader = New DevExpress.XtraReports.UI.PageHeaderBand
        Me.XrlblInspectedBy = New DevExpress.XtraReports.UI.XRLabel
        Me.XrlblInspectionType = New DevExpress.XtraReports.UI.XRLabel
        Me.XrlblInspectionDate = New DevExpress.XtraReports.UI.XRLabel
        Me.FormattingRule1 = New DevExpress.XtraReports.UI.FormattingRule
        Me.GroupHeader1 = New DevExpress.XtraReports.UI.GroupHeaderBand
        Me.XrLabel2 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel1 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrlblAsset = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel3 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel4 = New DevExpress.XtraReports.UI.XRLabel
        Me.TaMthlyInspLog1 = New Armory.ActionLogTableAdapters.taMthlyInspLog
        Me.ActionLogAdapter = New Armory.ActionLogTableAdapters.ActionLogAdapter
        Me.XrLabel9 = New DevExpress.XtraReports.UI.XRLabel
        Me.XrLabel10 = New DevExpress.XtraReports.UI.XRLabel
        CType(Me.dsActionLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrLabel8, Me.XrLabel7, Me.XrLabel6, Me.XrLabel5})
        Me.Detail.HeightF = 27.08333!
        Me.Detail.Name = "Detail"
        Me.Detail.SortFields.AddRange(New DevExpress.XtraReports.UI.GroupField() {New DevExpress.XtraReports.UI.GroupField("SerialNumber", DevExpress.XtraReports.UI.XRColumnSortOrder.Ascending), New DevExpress.XtraReports.UI.GroupField("InspectionDate", DevExpress.XtraReports.UI.XRColumnSortOrder.Descending)})
        '
        'XrLabel8
        '
        Me.XrLabel8.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.Name")})
        Me.XrLabel8.LocationFloat = New DevExpress.Utils.PointFloat(356.25!, 0.0!)
        Me.XrLabel8.Name = "XrLabel8"
        Me.XrLabel8.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel8.SizeF = New System.Drawing.SizeF(229.1667!, 23.0!)
        Me.XrLabel8.Text = "XrLabel8"
        '
        'XrLabel7
        '
        Me.XrLabel7.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.InspectedById")})
        Me.XrLabel7.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrLabel7.LocationFloat = New DevExpress.Utils.PointFloat(292.7083!, 0.0!)
        Me.XrLabel7.Name = "XrLabel7"
        Me.XrLabel7.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel7.SizeF = New System.Drawing.SizeF(52.08331!, 23.0!)
        Me.XrLabel7.StylePriority.UseFont = False
        Me.XrLabel7.Text = "XrLabel7"
        '
        'XrLabel6
        '
        Me.XrLabel6.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.InspectionType")})
        Me.XrLabel6.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrLabel6.LocationFloat = New DevExpress.Utils.PointFloat(151.0417!, 0.0!)
        Me.XrLabel6.Name = "XrLabel6"
        Me.XrLabel6.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel6.SizeF = New System.Drawing.SizeF(112.5!, 20.75!)
        Me.XrLabel6.StylePriority.UseFont = False
        Me.XrLabel6.Text = "XrLabel6"
        '
        'XrLabel5
        '
        Me.XrLabel5.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.InspectionDate", "{0:M/d/yyyy}")})
        Me.XrLabel5.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrLabel5.LocationFloat = New DevExpress.Utils.PointFloat(5.999994!, 0.0!)
        Me.XrLabel5.Name = "XrLabel5"
        Me.XrLabel5.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel5.SizeF = New System.Drawing.SizeF(100.0!, 23.0!)
        Me.XrLabel5.StylePriority.UseFont = False
        Me.XrLabel5.Text = "XrLabel5"
        '
        'XrlbltxtInspectedBy
        '
        Me.XrlbltxtInspectedBy.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.InspectedById")})
        Me.XrlbltxtInspectedBy.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrlbltxtInspectedBy.LocationFloat = New DevExpress.Utils.PointFloat(292.7083!, 10.00001!)
        Me.XrlbltxtInspectedBy.Name = "XrlbltxtInspectedBy"
        Me.XrlbltxtInspectedBy.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlbltxtInspectedBy.SizeF = New System.Drawing.SizeF(85.41669!, 23.0!)
        Me.XrlbltxtInspectedBy.StylePriority.UseFont = False
        Me.XrlbltxtInspectedBy.Text = "XrlbltxtInspectedBy"
        '
        'XrlbltxtInspectionType
        '
        Me.XrlbltxtInspectionType.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.InspectionType")})
        Me.XrlbltxtInspectionType.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrlbltxtInspectionType.LocationFloat = New DevExpress.Utils.PointFloat(151.0417!, 10.00001!)
        Me.XrlbltxtInspectionType.Name = "XrlbltxtInspectionType"
        Me.XrlbltxtInspectionType.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlbltxtInspectionType.SizeF = New System.Drawing.SizeF(125.0!, 23.0!)
        Me.XrlbltxtInspectionType.StylePriority.UseFont = False
        Me.XrlbltxtInspectionType.Text = "XrlbltxtInspectionType"
        '
        'XrlbltxtInspectionDate
        '
        Me.XrlbltxtInspectionDate.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.InspectionDate", "{0:M/d/yyyy}")})
        Me.XrlbltxtInspectionDate.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrlbltxtInspectionDate.LocationFloat = New DevExpress.Utils.PointFloat(10.00001!, 10.00001!)
        Me.XrlbltxtInspectionDate.Name = "XrlbltxtInspectionDate"
        Me.XrlbltxtInspectionDate.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlbltxtInspectionDate.SizeF = New System.Drawing.SizeF(100.0!, 23.0!)
        Me.XrlbltxtInspectionDate.StylePriority.UseFont = False
        Me.XrlbltxtInspectionDate.Text = "XrlbltxtInspectionDate"
        '
        'TopMargin
        '
        Me.TopMargin.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TopMargin.Name = "TopMargin"
        Me.TopMargin.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
        Me.TopMargin.StylePriority.UseFont = False
        Me.TopMargin.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'BottomMargin
        '
        Me.BottomMargin.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrPageInfo1, Me.XrPageInfo2})
        Me.BottomMargin.Name = "BottomMargin"
        Me.BottomMargin.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
        Me.BottomMargin.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'XrPageInfo1
        '
        Me.XrPageInfo1.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 10.00001!)
        Me.XrPageInfo1.Name = "XrPageInfo1"
        Me.XrPageInfo1.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrPageInfo1.PageInfo = DevExpress.XtraPrinting.PageInfo.DateTime
        Me.XrPageInfo1.SizeF = New System.Drawing.SizeF(234.875!, 23.0!)
        '
        'XrPageInfo2
        '
        Me.XrPageInfo2.Format = "Page {0} of {1}"
        Me.XrPageInfo2.LocationFloat = New DevExpress.Utils.PointFloat(468.125!, 10.00001!)
        Me.XrPageInfo2.Name = "XrPageInfo2"
        Me.XrPageInfo2.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrPageInfo2.SizeF = New System.Drawing.SizeF(259.875!, 23.0!)
        Me.XrPageInfo2.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopRight
        '
        'dsActionLog1
        '
        Me.dsActionLog1.DataSetName = "ActionLog"
        Me.dsActionLog1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'ReportHeader
        '
        Me.ReportHeader.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrlblAssetInspectionLog})
        Me.ReportHeader.HeightF = 61.45833!
        Me.ReportHeader.Name = "ReportHeader"
        '
        'XrlblAssetInspectionLog
        '
        Me.XrlblAssetInspectionLog.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold)
        Me.XrlblAssetInspectionLog.ForeColor = System.Drawing.Color.Teal
        Me.XrlblAssetInspectionLog.LocationFloat = New DevExpress.Utils.PointFloat(6.00001!, 6.00001!)
        Me.XrlblAssetInspectionLog.Name = "XrlblAssetInspectionLog"
        Me.XrlblAssetInspectionLog.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlblAssetInspectionLog.SizeF = New System.Drawing.SizeF(516.6667!, 41.45832!)
        Me.XrlblAssetInspectionLog.StylePriority.UseFont = False
        Me.XrlblAssetInspectionLog.StylePriority.UseForeColor = False
        Me.XrlblAssetInspectionLog.Text = "Monthly Asset Inspection Log"
        '
        'PageHeader
        '
        Me.PageHeader.HeightF = 11.54168!
        Me.PageHeader.Name = "PageHeader"
        '
        'XrlblInspectedBy
        '
        Me.XrlblInspectedBy.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.XrlblInspectedBy.LocationFloat = New DevExpress.Utils.PointFloat(292.7083!, 42.20832!)
        Me.XrlblInspectedBy.Name = "XrlblInspectedBy"
        Me.XrlblInspectedBy.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlblInspectedBy.SizeF = New System.Drawing.SizeF(122.9167!, 23.0!)
        Me.XrlblInspectedBy.StylePriority.UseFont = False
        Me.XrlblInspectedBy.Text = "Inspected By"
        '
        'XrlblInspectionType
        '
        Me.XrlblInspectionType.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.XrlblInspectionType.LocationFloat = New DevExpress.Utils.PointFloat(151.0417!, 42.20832!)
        Me.XrlblInspectionType.Name = "XrlblInspectionType"
        Me.XrlblInspectionType.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlblInspectionType.SizeF = New System.Drawing.SizeF(112.5!, 23.0!)
        Me.XrlblInspectionType.StylePriority.UseFont = False
        Me.XrlblInspectionType.Text = "Inspection Type"
        '
        'XrlblInspectionDate
        '
        Me.XrlblInspectionDate.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.XrlblInspectionDate.LocationFloat = New DevExpress.Utils.PointFloat(5.999994!, 42.20832!)
        Me.XrlblInspectionDate.Name = "XrlblInspectionDate"
        Me.XrlblInspectionDate.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlblInspectionDate.SizeF = New System.Drawing.SizeF(110.4167!, 23.0!)
        Me.XrlblInspectionDate.StylePriority.UseFont = False
        Me.XrlblInspectionDate.Text = "Inspection Date"
        '
        'FormattingRule1
        '
        Me.FormattingRule1.Name = "FormattingRule1"
        '
        'GroupHeader1
        '
        Me.GroupHeader1.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrLabel10, Me.XrLabel9, Me.XrLabel2, Me.XrLabel1, Me.XrlblAsset, Me.XrlblInspectionDate, Me.XrlblInspectionType, Me.XrlblInspectedBy})
        Me.GroupHeader1.GroupFields.AddRange(New DevExpress.XtraReports.UI.GroupField() {New DevExpress.XtraReports.UI.GroupField("SerialNumber", DevExpress.XtraReports.UI.XRColumnSortOrder.Ascending)})
        Me.GroupHeader1.HeightF = 65.83334!
        Me.GroupHeader1.Name = "GroupHeader1"
        Me.GroupHeader1.RepeatEveryPage = True
        '
        'XrLabel2
        '
        Me.XrLabel2.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.AssetType")})
        Me.XrLabel2.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.XrLabel2.LocationFloat = New DevExpress.Utils.PointFloat(589.0416!, 10.00001!)
        Me.XrLabel2.Name = "XrLabel2"
        Me.XrLabel2.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel2.SizeF = New System.Drawing.SizeF(148.9584!, 23.0!)
        Me.XrLabel2.StylePriority.UseFont = False
        Me.XrLabel2.Text = "XrLabel2"
        '
        'XrLabel1
        '
        Me.XrLabel1.AutoWidth = True
        Me.XrLabel1.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.SerialNumber")})
        Me.XrLabel1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrLabel1.LocationFloat = New DevExpress.Utils.PointFloat(84.37503!, 10.00001!)
        Me.XrLabel1.Name = "XrLabel1"
        Me.XrLabel1.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel1.SizeF = New System.Drawing.SizeF(179.1667!, 23.0!)
        Me.XrLabel1.StylePriority.UseFont = False
        Me.XrLabel1.Text = "XrLabel1"
        '
        'XrlblAsset
        '
        Me.XrlblAsset.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrlblAsset.LocationFloat = New DevExpress.Utils.PointFloat(8.95834!, 10.00001!)
        Me.XrlblAsset.Name = "XrlblAsset"
        Me.XrlblAsset.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrlblAsset.SizeF = New System.Drawing.SizeF(63.54166!, 23.0!)
        Me.XrlblAsset.StylePriority.UseFont = False
        Me.XrlblAsset.Text = "Asset:  "
        '
        'XrLabel3
        '
        Me.XrLabel3.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.FirstName")})
        Me.XrLabel3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrLabel3.LocationFloat = New DevExpress.Utils.PointFloat(393.75!, 10.00001!)
        Me.XrLabel3.Name = "XrLabel3"
        Me.XrLabel3.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 96.0!)
        Me.XrLabel3.SizeF = New System.Drawing.SizeF(100.0!, 23.0!)
        Me.XrLabel3.StylePriority.UseFont = False
        Me.XrLabel3.Text = "XrLabel3"
        '
        'XrLabel4
        '
        Me.XrLabel4.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.LastName")})
        Me.XrLabel4.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.XrLabel4.LocationFloat = New DevExpress.Utils.PointFloat(512.5!, 10.00001!)
        Me.XrLabel4.Name = "XrLabel4"
        Me.XrLabel4.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 96.0!)
        Me.XrLabel4.SizeF = New System.Drawing.SizeF(100.0!, 23.0!)
        Me.XrLabel4.StylePriority.UseFont = False
        Me.XrLabel4.Text = "XrLabel4"
        '
        'TaMthlyInspLog1
        '
        Me.TaMthlyInspLog1.ClearBeforeFill = True
        '
        'ActionLogAdapter
        '
        Me.ActionLogAdapter.ClearBeforeFill = True
        '
        'XrLabel9
        '
        Me.XrLabel9.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "MthlyInspLog.Shift")})
        Me.XrLabel9.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrLabel9.LocationFloat = New DevExpress.Utils.PointFloat(394.7917!, 10.00001!)
        Me.XrLabel9.Name = "XrLabel9"
        Me.XrLabel9.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 96.0!)
        Me.XrLabel9.SizeF = New System.Drawing.SizeF(190.625!, 23.0!)
        Me.XrLabel9.StylePriority.UseFont = False
        Me.XrLabel9.Text = "XrLabel9"
        '
        'XrLabel10
        '
        Me.XrLabel10.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrLabel10.LocationFloat = New DevExpress.Utils.PointFloat(292.7083!, 10.00001!)
        Me.XrLabel10.Name = "XrLabel10"
        Me.XrLabel10.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel10.SizeF = New System.Drawing.SizeF(97.91666!, 23.0!)
        Me.XrLabel10.StylePriority.UseFont = False
        Me.XrLabel10.Text = "Weapon #:"
        '
        'rptMthlyAssetInspectionLog
        '
        Me.Bands.AddRange(New DevExpress.XtraReports.UI.Band() {Me.Detail, Me.TopMargin, Me.BottomMargin, Me.ReportHeader, Me.PageHeader, Me.GroupHeader1})
        Me.DataAdapter = Me.TaMthlyInspLog1
        Me.DataMember = "MthlyInspLog"
        Me.DataSource = Me.dsActionLog1
        Me.FormattingRuleSheet.AddRange(New DevExpress.XtraReports.UI.FormattingRule() {Me.FormattingRule1})
        Me.Margins = New System.Drawing.Printing.Margins(56, 56, 100, 100)
        Me.ScriptLanguage = DevExpress.XtraReports.ScriptLanguage.VisualBasic
        Me.Version = "11.2"
        CType(Me.dsActionLog1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Friend WithEvents Detail As DevExpress.XtraReports.UI.DetailBand
    Friend WithEvents TopMargin As DevExpress.XtraReports.UI.TopMarginBand
    Friend WithEvents BottomMargin As DevExpress.XtraReports.UI.BottomMarginBand
    Friend WithEvents dsActionLog1 As Armory.ActionLog
    Friend WithEvents ReportHeader As DevExpress.XtraReports.UI.ReportHeaderBand
    Friend WithEvents XrlblAssetInspectionLog As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents PageHeader As DevExpress.XtraReports.UI.PageHeaderBand
    Friend WithEvents XrlblInspectedBy As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrlblInspectionType As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrlblInspectionDate As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrlbltxtInspectionDate As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrlbltxtInspectedBy As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrlbltxtInspectionType As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents FormattingRule1 As DevExpress.XtraReports.UI.FormattingRule
    Friend WithEvents GroupHeader1 As DevExpress.XtraReports.UI.GroupHeaderBand
    Friend WithEvents XrLabel1 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrlblAsset As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrPageInfo2 As DevExpress.XtraReports.UI.XRPageInfo
    Friend WithEvents XrPageInfo1 As DevExpress.XtraReports.UI.XRPageInfo
    Friend WithEvents XrLabel4 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel3 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel2 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel6 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel5 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel7 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents TaMthlyInspLog1 As Armory.ActionLogTableAdapters.taMthlyInspLog
    Friend WithEvents ActionLogAdapter As Armory.ActionLogTableAdapters.ActionLogAdapter
    Friend WithEvents XrLabel8 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel10 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents XrLabel9 As DevExpress.XtraReports.UI.XRLabel
End Class
