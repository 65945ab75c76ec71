<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditAsset
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditAsset))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslReaderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrScanFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtSerialNumber = New System.Windows.Forms.TextBox()
        Me.cboAssetType = New System.Windows.Forms.ComboBox()
        Me.lblTagID = New System.Windows.Forms.Label()
        Me.lblStatusMessage = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.llStartReader = New System.Windows.Forms.LinkLabel()
        Me.dtpInspectionDate1 = New System.Windows.Forms.DateTimePicker()
        Me.dtpInspectionDate2 = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMiscNotes = New System.Windows.Forms.TextBox()
        Me.lvQualifications = New System.Windows.Forms.ListView()
        Me.chQualification = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dtpInspectionDate3 = New System.Windows.Forms.DateTimePicker()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtShift = New System.Windows.Forms.TextBox()
        Me.chkUseCleaningDate = New System.Windows.Forms.CheckBox()
        Me.chkUseTestFireDate = New System.Windows.Forms.CheckBox()
        Me.chkUseInspectionDate = New System.Windows.Forms.CheckBox()
        Me.chkOOS = New System.Windows.Forms.CheckBox()
        Me.btnInspectionDte1 = New System.Windows.Forms.Button()
        Me.btnInspectionDte2 = New System.Windows.Forms.Button()
        Me.btnInspectionDte3 = New System.Windows.Forms.Button()
        Me.dtpInserviceDate = New System.Windows.Forms.DateTimePicker()
        Me.lblInServiceDate = New System.Windows.Forms.Label()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsslReaderStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 468)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(501, 30)
        Me.StatusStrip.TabIndex = 18
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(42, 25)
        Me.ToolStripStatusLabel1.Text = "RFID:"
        '
        'tsslReaderStatus
        '
        Me.tsslReaderStatus.AutoSize = False
        Me.tsslReaderStatus.BackColor = System.Drawing.Color.Red
        Me.tsslReaderStatus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslReaderStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.tsslReaderStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsslReaderStatus.Name = "tsslReaderStatus"
        Me.tsslReaderStatus.Size = New System.Drawing.Size(150, 25)
        Me.tsslReaderStatus.Text = "<Status>"
        '
        'tmrScanFlasher
        '
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(239, 401)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(91, 41)
        Me.btnSave.TabIndex = 19
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(127, 401)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 41)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Location = New System.Drawing.Point(127, 59)
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(203, 20)
        Me.txtSerialNumber.TabIndex = 21
        '
        'cboAssetType
        '
        Me.cboAssetType.FormattingEnabled = True
        Me.cboAssetType.Location = New System.Drawing.Point(127, 87)
        Me.cboAssetType.Name = "cboAssetType"
        Me.cboAssetType.Size = New System.Drawing.Size(203, 21)
        Me.cboAssetType.TabIndex = 22
        '
        'lblTagID
        '
        Me.lblTagID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagID.Location = New System.Drawing.Point(127, 16)
        Me.lblTagID.Name = "lblTagID"
        Me.lblTagID.Size = New System.Drawing.Size(205, 17)
        Me.lblTagID.TabIndex = 23
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatusMessage.Location = New System.Drawing.Point(0, 447)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(501, 21)
        Me.lblStatusMessage.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(25, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 12)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Tag ID"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(25, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 12)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Asset Type"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(25, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 12)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Serial Number"
        '
        'llStartReader
        '
        Me.llStartReader.AutoSize = True
        Me.llStartReader.Location = New System.Drawing.Point(-3, 387)
        Me.llStartReader.Name = "llStartReader"
        Me.llStartReader.Size = New System.Drawing.Size(95, 13)
        Me.llStartReader.TabIndex = 28
        Me.llStartReader.TabStop = True
        Me.llStartReader.Text = "Start RFID Reader"
        '
        'dtpInspectionDate1
        '
        Me.dtpInspectionDate1.Enabled = False
        Me.dtpInspectionDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDate1.Location = New System.Drawing.Point(221, 164)
        Me.dtpInspectionDate1.Name = "dtpInspectionDate1"
        Me.dtpInspectionDate1.Size = New System.Drawing.Size(107, 20)
        Me.dtpInspectionDate1.TabIndex = 29
        '
        'dtpInspectionDate2
        '
        Me.dtpInspectionDate2.Enabled = False
        Me.dtpInspectionDate2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDate2.Location = New System.Drawing.Point(221, 204)
        Me.dtpInspectionDate2.Name = "dtpInspectionDate2"
        Me.dtpInspectionDate2.Size = New System.Drawing.Size(107, 20)
        Me.dtpInspectionDate2.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 164)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 12)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Cleaning Date"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 204)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 12)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Test Fire Date"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(58, 308)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Misc. Notes"
        '
        'txtMiscNotes
        '
        Me.txtMiscNotes.Location = New System.Drawing.Point(127, 308)
        Me.txtMiscNotes.Multiline = True
        Me.txtMiscNotes.Name = "txtMiscNotes"
        Me.txtMiscNotes.Size = New System.Drawing.Size(201, 60)
        Me.txtMiscNotes.TabIndex = 34
        '
        'lvQualifications
        '
        Me.lvQualifications.CheckBoxes = True
        Me.lvQualifications.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chQualification})
        Me.lvQualifications.Location = New System.Drawing.Point(349, 61)
        Me.lvQualifications.Name = "lvQualifications"
        Me.lvQualifications.Size = New System.Drawing.Size(139, 293)
        Me.lvQualifications.TabIndex = 35
        Me.lvQualifications.UseCompatibleStateImageBehavior = False
        Me.lvQualifications.View = System.Windows.Forms.View.Details
        Me.lvQualifications.Visible = False
        '
        'chQualification
        '
        Me.chQualification.Text = "Qualification"
        Me.chQualification.Width = 114
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(350, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(137, 43)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "Required Qualifications"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label7.Visible = False
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(418, 401)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(69, 30)
        Me.btnTest.TabIndex = 37
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        Me.btnTest.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 244)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 12)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "Inspection Date"
        Me.Label8.Visible = False
        '
        'dtpInspectionDate3
        '
        Me.dtpInspectionDate3.Enabled = False
        Me.dtpInspectionDate3.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDate3.Location = New System.Drawing.Point(221, 244)
        Me.dtpInspectionDate3.Name = "dtpInspectionDate3"
        Me.dtpInspectionDate3.Size = New System.Drawing.Size(107, 20)
        Me.dtpInspectionDate3.TabIndex = 38
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 285)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 13)
        Me.Label10.TabIndex = 52
        Me.Label10.Text = "Weapon Number"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtShift
        '
        Me.txtShift.Location = New System.Drawing.Point(127, 282)
        Me.txtShift.Name = "txtShift"
        Me.txtShift.Size = New System.Drawing.Size(203, 20)
        Me.txtShift.TabIndex = 51
        '
        'chkUseCleaningDate
        '
        Me.chkUseCleaningDate.AutoSize = True
        Me.chkUseCleaningDate.Checked = True
        Me.chkUseCleaningDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseCleaningDate.Location = New System.Drawing.Point(45, 179)
        Me.chkUseCleaningDate.Name = "chkUseCleaningDate"
        Me.chkUseCleaningDate.Size = New System.Drawing.Size(15, 14)
        Me.chkUseCleaningDate.TabIndex = 53
        Me.chkUseCleaningDate.UseVisualStyleBackColor = True
        Me.chkUseCleaningDate.Visible = False
        '
        'chkUseTestFireDate
        '
        Me.chkUseTestFireDate.AutoSize = True
        Me.chkUseTestFireDate.Checked = True
        Me.chkUseTestFireDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseTestFireDate.Location = New System.Drawing.Point(45, 219)
        Me.chkUseTestFireDate.Name = "chkUseTestFireDate"
        Me.chkUseTestFireDate.Size = New System.Drawing.Size(15, 14)
        Me.chkUseTestFireDate.TabIndex = 54
        Me.chkUseTestFireDate.UseVisualStyleBackColor = True
        Me.chkUseTestFireDate.Visible = False
        '
        'chkUseInspectionDate
        '
        Me.chkUseInspectionDate.AutoSize = True
        Me.chkUseInspectionDate.Checked = True
        Me.chkUseInspectionDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseInspectionDate.Location = New System.Drawing.Point(32, 259)
        Me.chkUseInspectionDate.Name = "chkUseInspectionDate"
        Me.chkUseInspectionDate.Size = New System.Drawing.Size(15, 14)
        Me.chkUseInspectionDate.TabIndex = 55
        Me.chkUseInspectionDate.UseVisualStyleBackColor = True
        Me.chkUseInspectionDate.Visible = False
        '
        'chkOOS
        '
        Me.chkOOS.AutoSize = True
        Me.chkOOS.Location = New System.Drawing.Point(127, 378)
        Me.chkOOS.Name = "chkOOS"
        Me.chkOOS.Size = New System.Drawing.Size(176, 17)
        Me.chkOOS.TabIndex = 56
        Me.chkOOS.Text = "Item is temporarily out of service"
        Me.chkOOS.UseVisualStyleBackColor = True
        '
        'btnInspectionDte1
        '
        Me.btnInspectionDte1.Location = New System.Drawing.Point(112, 159)
        Me.btnInspectionDte1.Name = "btnInspectionDte1"
        Me.btnInspectionDte1.Size = New System.Drawing.Size(103, 34)
        Me.btnInspectionDte1.TabIndex = 57
        Me.btnInspectionDte1.Text = "Set Monthly Inspection Date"
        Me.btnInspectionDte1.UseVisualStyleBackColor = True
        '
        'btnInspectionDte2
        '
        Me.btnInspectionDte2.Location = New System.Drawing.Point(112, 199)
        Me.btnInspectionDte2.Name = "btnInspectionDte2"
        Me.btnInspectionDte2.Size = New System.Drawing.Size(103, 34)
        Me.btnInspectionDte2.TabIndex = 58
        Me.btnInspectionDte2.Text = "Set Quarter Inspection Date"
        Me.btnInspectionDte2.UseVisualStyleBackColor = True
        '
        'btnInspectionDte3
        '
        Me.btnInspectionDte3.Location = New System.Drawing.Point(112, 239)
        Me.btnInspectionDte3.Name = "btnInspectionDte3"
        Me.btnInspectionDte3.Size = New System.Drawing.Size(103, 34)
        Me.btnInspectionDte3.TabIndex = 59
        Me.btnInspectionDte3.Text = "Set Semi-Annual Inspection Date"
        Me.btnInspectionDte3.UseVisualStyleBackColor = True
        '
        'dtpInserviceDate
        '
        Me.dtpInserviceDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInserviceDate.Location = New System.Drawing.Point(223, 124)
        Me.dtpInserviceDate.Name = "dtpInserviceDate"
        Me.dtpInserviceDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpInserviceDate.TabIndex = 61
        Me.dtpInserviceDate.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        'lblInServiceDate
        '
        Me.lblInServiceDate.AutoSize = True
        Me.lblInServiceDate.Location = New System.Drawing.Point(137, 130)
        Me.lblInServiceDate.Name = "lblInServiceDate"
        Me.lblInServiceDate.Size = New System.Drawing.Size(78, 13)
        Me.lblInServiceDate.TabIndex = 62
        Me.lblInServiceDate.Text = "InService Date"
        '
        'frmEditAsset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PeachPuff
        Me.ClientSize = New System.Drawing.Size(501, 498)
        Me.Controls.Add(Me.lblInServiceDate)
        Me.Controls.Add(Me.dtpInserviceDate)
        Me.Controls.Add(Me.btnInspectionDte3)
        Me.Controls.Add(Me.btnInspectionDte2)
        Me.Controls.Add(Me.btnInspectionDte1)
        Me.Controls.Add(Me.chkOOS)
        Me.Controls.Add(Me.chkUseInspectionDate)
        Me.Controls.Add(Me.chkUseTestFireDate)
        Me.Controls.Add(Me.chkUseCleaningDate)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtShift)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.dtpInspectionDate3)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvQualifications)
        Me.Controls.Add(Me.txtMiscNotes)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dtpInspectionDate2)
        Me.Controls.Add(Me.dtpInspectionDate1)
        Me.Controls.Add(Me.llStartReader)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStatusMessage)
        Me.Controls.Add(Me.lblTagID)
        Me.Controls.Add(Me.cboAssetType)
        Me.Controls.Add(Me.txtSerialNumber)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditAsset"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmEditAsset"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrScanFlasher As System.Windows.Forms.Timer
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents cboAssetType As System.Windows.Forms.ComboBox
    Friend WithEvents lblTagID As System.Windows.Forms.Label
    Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents llStartReader As System.Windows.Forms.LinkLabel
    Friend WithEvents dtpInspectionDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpInspectionDate2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMiscNotes As System.Windows.Forms.TextBox
    Friend WithEvents lvQualifications As System.Windows.Forms.ListView
    Friend WithEvents chQualification As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dtpInspectionDate3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtShift As System.Windows.Forms.TextBox
    Friend WithEvents chkUseCleaningDate As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseTestFireDate As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseInspectionDate As System.Windows.Forms.CheckBox
    Friend WithEvents chkOOS As System.Windows.Forms.CheckBox
    Friend WithEvents btnInspectionDte1 As System.Windows.Forms.Button
    Friend WithEvents btnInspectionDte2 As System.Windows.Forms.Button
    Friend WithEvents btnInspectionDte3 As System.Windows.Forms.Button
    Friend WithEvents dtpInserviceDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblInServiceDate As System.Windows.Forms.Label
End Class
