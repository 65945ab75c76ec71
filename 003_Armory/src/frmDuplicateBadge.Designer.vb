<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDuplicateBadge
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
        Me.components = New System.ComponentModel.Container
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsslReaderStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblStatusMessage = New System.Windows.Forms.Label
        Me.tmrScanFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTagID = New System.Windows.Forms.Label
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.lvEmployees = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.btnClose = New System.Windows.Forms.Button
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsslReaderStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 431)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(547, 30)
        Me.StatusStrip.TabIndex = 37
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
        Me.tsslReaderStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.tsslReaderStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.tsslReaderStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsslReaderStatus.Name = "tsslReaderStatus"
        Me.tsslReaderStatus.Size = New System.Drawing.Size(150, 25)
        Me.tsslReaderStatus.Text = "<Status>"
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusMessage.Location = New System.Drawing.Point(-7, 398)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(554, 33)
        Me.lblStatusMessage.TabIndex = 36
        '
        'tmrScanFlasher
        '
        Me.tmrScanFlasher.Interval = 500
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(1, 367)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 12)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Tag ID"
        '
        'lblTagID
        '
        Me.lblTagID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagID.Location = New System.Drawing.Point(64, 362)
        Me.lblTagID.Name = "lblTagID"
        Me.lblTagID.Size = New System.Drawing.Size(162, 17)
        Me.lblTagID.TabIndex = 39
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(18, 18)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(517, 58)
        Me.lblInstructions.TabIndex = 45
        Me.lblInstructions.Text = "<instructions>"
        Me.lblInstructions.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvEmployees
        '
        Me.lvEmployees.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvEmployees.Location = New System.Drawing.Point(14, 93)
        Me.lvEmployees.Name = "lvEmployees"
        Me.lvEmployees.Size = New System.Drawing.Size(505, 243)
        Me.lvEmployees.TabIndex = 46
        Me.lvEmployees.UseCompatibleStateImageBehavior = False
        Me.lvEmployees.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Tag ID"
        Me.ColumnHeader1.Width = 107
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "First Name"
        Me.ColumnHeader2.Width = 119
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Last Name"
        Me.ColumnHeader3.Width = 139
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Shift"
        Me.ColumnHeader4.Width = 124
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(404, 360)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(115, 27)
        Me.btnClose.TabIndex = 47
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmDuplicateBadge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(547, 461)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvEmployees)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTagID)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.lblStatusMessage)
        Me.Name = "frmDuplicateBadge"
        Me.Text = "Badge Duplication"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
    Friend WithEvents tmrScanFlasher As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTagID As System.Windows.Forms.Label
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents lvEmployees As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
