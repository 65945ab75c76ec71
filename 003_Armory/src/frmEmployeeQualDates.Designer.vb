<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmployeeQualDates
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
        Me.lblQualDescription = New System.Windows.Forms.Label()
        Me.dtpQualDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpExpiration = New System.Windows.Forms.DateTimePicker()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblQualDescription
        '
        Me.lblQualDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblQualDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQualDescription.Location = New System.Drawing.Point(21, 20)
        Me.lblQualDescription.Name = "lblQualDescription"
        Me.lblQualDescription.Size = New System.Drawing.Size(256, 30)
        Me.lblQualDescription.TabIndex = 0
        Me.lblQualDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpQualDate
        '
        Me.dtpQualDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpQualDate.Location = New System.Drawing.Point(163, 70)
        Me.dtpQualDate.Name = "dtpQualDate"
        Me.dtpQualDate.Size = New System.Drawing.Size(114, 20)
        Me.dtpQualDate.TabIndex = 1
        '
        'dtpExpiration
        '
        Me.dtpExpiration.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpExpiration.Location = New System.Drawing.Point(163, 96)
        Me.dtpExpiration.Name = "dtpExpiration"
        Me.dtpExpiration.Size = New System.Drawing.Size(114, 20)
        Me.dtpExpiration.TabIndex = 2
        '
        'btnDone
        '
        Me.btnDone.Location = New System.Drawing.Point(95, 129)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(92, 22)
        Me.btnDone.TabIndex = 3
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(18, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Qualification Date"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(18, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Expiration Date"
        '
        'frmEmployeeQualDates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(292, 162)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.dtpExpiration)
        Me.Controls.Add(Me.dtpQualDate)
        Me.Controls.Add(Me.lblQualDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmEmployeeQualDates"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Employee Qualification Dates"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblQualDescription As System.Windows.Forms.Label
    Friend WithEvents dtpQualDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpExpiration As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
