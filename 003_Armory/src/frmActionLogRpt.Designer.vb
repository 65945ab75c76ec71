<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActionLogRpt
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
        Me.dtpActionLog = New System.Windows.Forms.DateTimePicker
        Me.lblActionLogDate = New System.Windows.Forms.Label
        Me.btnActionLogByDate = New System.Windows.Forms.Button
        Me.btnActionLogRptAllDates = New System.Windows.Forms.Button
        Me.btnCreateFile = New System.Windows.Forms.Button
        Me.btnDeleteRows = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'dtpActionLog
        '
        Me.dtpActionLog.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpActionLog.Location = New System.Drawing.Point(12, 26)
        Me.dtpActionLog.Name = "dtpActionLog"
        Me.dtpActionLog.Size = New System.Drawing.Size(114, 20)
        Me.dtpActionLog.TabIndex = 0
        '
        'lblActionLogDate
        '
        Me.lblActionLogDate.AutoSize = True
        Me.lblActionLogDate.Location = New System.Drawing.Point(12, 10)
        Me.lblActionLogDate.Name = "lblActionLogDate"
        Me.lblActionLogDate.Size = New System.Drawing.Size(84, 13)
        Me.lblActionLogDate.TabIndex = 1
        Me.lblActionLogDate.Text = "Action Log Date"
        '
        'btnActionLogByDate
        '
        Me.btnActionLogByDate.Location = New System.Drawing.Point(132, 12)
        Me.btnActionLogByDate.Name = "btnActionLogByDate"
        Me.btnActionLogByDate.Size = New System.Drawing.Size(87, 34)
        Me.btnActionLogByDate.TabIndex = 2
        Me.btnActionLogByDate.Text = "Action Log Report by Date"
        Me.btnActionLogByDate.UseVisualStyleBackColor = True
        '
        'btnActionLogRptAllDates
        '
        Me.btnActionLogRptAllDates.Location = New System.Drawing.Point(235, 12)
        Me.btnActionLogRptAllDates.Name = "btnActionLogRptAllDates"
        Me.btnActionLogRptAllDates.Size = New System.Drawing.Size(97, 34)
        Me.btnActionLogRptAllDates.TabIndex = 3
        Me.btnActionLogRptAllDates.Text = "Action Log Report All Dates"
        Me.btnActionLogRptAllDates.UseVisualStyleBackColor = True
        '
        'btnCreateFile
        '
        Me.btnCreateFile.Location = New System.Drawing.Point(132, 52)
        Me.btnCreateFile.Name = "btnCreateFile"
        Me.btnCreateFile.Size = New System.Drawing.Size(87, 35)
        Me.btnCreateFile.TabIndex = 4
        Me.btnCreateFile.Text = "Create File By Date"
        Me.btnCreateFile.UseVisualStyleBackColor = True
        Me.btnCreateFile.Visible = False
        '
        'btnDeleteRows
        '
        Me.btnDeleteRows.Location = New System.Drawing.Point(15, 52)
        Me.btnDeleteRows.Name = "btnDeleteRows"
        Me.btnDeleteRows.Size = New System.Drawing.Size(97, 35)
        Me.btnDeleteRows.TabIndex = 5
        Me.btnDeleteRows.Text = "Delete Log Entries By Date"
        Me.btnDeleteRows.UseVisualStyleBackColor = True
        '
        'frmActionLogRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 144)
        Me.Controls.Add(Me.btnDeleteRows)
        Me.Controls.Add(Me.btnCreateFile)
        Me.Controls.Add(Me.btnActionLogRptAllDates)
        Me.Controls.Add(Me.btnActionLogByDate)
        Me.Controls.Add(Me.lblActionLogDate)
        Me.Controls.Add(Me.dtpActionLog)
        Me.Name = "frmActionLogRpt"
        Me.Text = "Action Log Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpActionLog As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblActionLogDate As System.Windows.Forms.Label
    Friend WithEvents btnActionLogByDate As System.Windows.Forms.Button
    Friend WithEvents btnActionLogRptAllDates As System.Windows.Forms.Button
    Friend WithEvents btnCreateFile As System.Windows.Forms.Button
    Friend WithEvents btnDeleteRows As System.Windows.Forms.Button
End Class
