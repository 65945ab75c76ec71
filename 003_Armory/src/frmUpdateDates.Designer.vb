<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateDates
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
        Me.lvAssets = New System.Windows.Forms.ListView
        Me.chDescription = New System.Windows.Forms.ColumnHeader
        Me.chSerialNumber = New System.Windows.Forms.ColumnHeader
        Me.chShift = New System.Windows.Forms.ColumnHeader
        Me.chInspectionDate1 = New System.Windows.Forms.ColumnHeader
        Me.chINspectionDate2 = New System.Windows.Forms.ColumnHeader
        Me.chInspectionDate3 = New System.Windows.Forms.ColumnHeader
        Me.dtpInspectionDte1 = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.dtpInspectionDte2 = New System.Windows.Forms.DateTimePicker
        Me.Label6 = New System.Windows.Forms.Label
        Me.dtpInspectionDte3 = New System.Windows.Forms.DateTimePicker
        Me.btnInspectionDte1 = New System.Windows.Forms.Button
        Me.btnInspectionDte2 = New System.Windows.Forms.Button
        Me.btnInspectionDte3 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvAssets
        '
        Me.lvAssets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chDescription, Me.chSerialNumber, Me.chShift, Me.chInspectionDate1, Me.chINspectionDate2, Me.chInspectionDate3})
        Me.lvAssets.FullRowSelect = True
        Me.lvAssets.Location = New System.Drawing.Point(6, 10)
        Me.lvAssets.MultiSelect = False
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(616, 435)
        Me.lvAssets.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvAssets.TabIndex = 0
        Me.lvAssets.UseCompatibleStateImageBehavior = False
        Me.lvAssets.View = System.Windows.Forms.View.Details
        '
        'chDescription
        '
        Me.chDescription.Text = "Description"
        Me.chDescription.Width = 129
        '
        'chSerialNumber
        '
        Me.chSerialNumber.Text = "Serial Number"
        Me.chSerialNumber.Width = 81
        '
        'chShift
        '
        Me.chShift.Text = "Weapon #"
        Me.chShift.Width = 70
        '
        'chInspectionDate1
        '
        Me.chInspectionDate1.Text = "Monthly Insp. Date"
        Me.chInspectionDate1.Width = 101
        '
        'chINspectionDate2
        '
        Me.chINspectionDate2.Text = "Qrtrly Insp. Date"
        Me.chINspectionDate2.Width = 91
        '
        'chInspectionDate3
        '
        Me.chInspectionDate3.Text = "Semi-Annual Insp. Date"
        Me.chInspectionDate3.Width = 125
        '
        'dtpInspectionDte1
        '
        Me.dtpInspectionDte1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpInspectionDte1.Enabled = False
        Me.dtpInspectionDte1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDte1.Location = New System.Drawing.Point(655, 51)
        Me.dtpInspectionDte1.Name = "dtpInspectionDte1"
        Me.dtpInspectionDte1.Size = New System.Drawing.Size(108, 20)
        Me.dtpInspectionDte1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(652, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Monthly Inpection Date"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(652, 209)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(127, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Quarterly Inspection Date"
        '
        'dtpInspectionDte2
        '
        Me.dtpInspectionDte2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpInspectionDte2.Enabled = False
        Me.dtpInspectionDte2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDte2.Location = New System.Drawing.Point(655, 225)
        Me.dtpInspectionDte2.Name = "dtpInspectionDte2"
        Me.dtpInspectionDte2.Size = New System.Drawing.Size(108, 20)
        Me.dtpInspectionDte2.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(652, 369)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Semi-Annual Inspection Date"
        '
        'dtpInspectionDte3
        '
        Me.dtpInspectionDte3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpInspectionDte3.Enabled = False
        Me.dtpInspectionDte3.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpInspectionDte3.Location = New System.Drawing.Point(655, 385)
        Me.dtpInspectionDte3.Name = "dtpInspectionDte3"
        Me.dtpInspectionDte3.Size = New System.Drawing.Size(108, 20)
        Me.dtpInspectionDte3.TabIndex = 11
        '
        'btnInspectionDte1
        '
        Me.btnInspectionDte1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInspectionDte1.Location = New System.Drawing.Point(664, 77)
        Me.btnInspectionDte1.Name = "btnInspectionDte1"
        Me.btnInspectionDte1.Size = New System.Drawing.Size(77, 24)
        Me.btnInspectionDte1.TabIndex = 15
        Me.btnInspectionDte1.Text = "Save"
        Me.btnInspectionDte1.UseVisualStyleBackColor = True
        '
        'btnInspectionDte2
        '
        Me.btnInspectionDte2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInspectionDte2.Location = New System.Drawing.Point(663, 251)
        Me.btnInspectionDte2.Name = "btnInspectionDte2"
        Me.btnInspectionDte2.Size = New System.Drawing.Size(77, 24)
        Me.btnInspectionDte2.TabIndex = 16
        Me.btnInspectionDte2.Text = "Save"
        Me.btnInspectionDte2.UseVisualStyleBackColor = True
        '
        'btnInspectionDte3
        '
        Me.btnInspectionDte3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInspectionDte3.Location = New System.Drawing.Point(664, 411)
        Me.btnInspectionDte3.Name = "btnInspectionDte3"
        Me.btnInspectionDte3.Size = New System.Drawing.Size(77, 24)
        Me.btnInspectionDte3.TabIndex = 17
        Me.btnInspectionDte3.Text = "Save"
        Me.btnInspectionDte3.UseVisualStyleBackColor = True
        '
        'frmUpdateDates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(798, 454)
        Me.Controls.Add(Me.btnInspectionDte3)
        Me.Controls.Add(Me.btnInspectionDte2)
        Me.Controls.Add(Me.btnInspectionDte1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.dtpInspectionDte3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dtpInspectionDte2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpInspectionDte1)
        Me.Controls.Add(Me.lvAssets)
        Me.Name = "frmUpdateDates"
        Me.Text = "Update Dates"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents dtpInspectionDte1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtpInspectionDte2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dtpInspectionDte3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnInspectionDte1 As System.Windows.Forms.Button
    Friend WithEvents btnInspectionDte2 As System.Windows.Forms.Button
    Friend WithEvents btnInspectionDte3 As System.Windows.Forms.Button
    Friend WithEvents chDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents chInspectionDate3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chINspectionDate2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chInspectionDate1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chShift As System.Windows.Forms.ColumnHeader
End Class
