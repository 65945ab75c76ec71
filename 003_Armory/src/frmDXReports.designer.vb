<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDXReports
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
        Me.btnAllAssets = New System.Windows.Forms.Button
        Me.cmsRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.btnAllEmployees = New System.Windows.Forms.Button
        Me.btnInventories = New System.Windows.Forms.Button
        Me.btnCheckedOutAssets = New System.Windows.Forms.Button
        Me.btnCheckedInAssets = New System.Windows.Forms.Button
        Me.btnActionLog = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnMonthlyInspection = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.cmsRightClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAllAssets
        '
        Me.btnAllAssets.ContextMenuStrip = Me.cmsRightClick
        Me.btnAllAssets.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAllAssets.Location = New System.Drawing.Point(3, 23)
        Me.btnAllAssets.Name = "btnAllAssets"
        Me.btnAllAssets.Size = New System.Drawing.Size(296, 39)
        Me.btnAllAssets.TabIndex = 1
        Me.btnAllAssets.Text = "All Assets"
        Me.btnAllAssets.UseVisualStyleBackColor = True
        '
        'cmsRightClick
        '
        Me.cmsRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem})
        Me.cmsRightClick.Name = "cmsRightClick"
        Me.cmsRightClick.Size = New System.Drawing.Size(153, 48)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'btnAllEmployees
        '
        Me.btnAllEmployees.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAllEmployees.Location = New System.Drawing.Point(3, 158)
        Me.btnAllEmployees.Name = "btnAllEmployees"
        Me.btnAllEmployees.Size = New System.Drawing.Size(296, 39)
        Me.btnAllEmployees.TabIndex = 2
        Me.btnAllEmployees.Text = "All Employees"
        Me.btnAllEmployees.UseVisualStyleBackColor = True
        '
        'btnInventories
        '
        Me.btnInventories.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInventories.Location = New System.Drawing.Point(3, 203)
        Me.btnInventories.Name = "btnInventories"
        Me.btnInventories.Size = New System.Drawing.Size(296, 39)
        Me.btnInventories.TabIndex = 3
        Me.btnInventories.Text = "Inventories"
        Me.btnInventories.UseVisualStyleBackColor = True
        '
        'btnCheckedOutAssets
        '
        Me.btnCheckedOutAssets.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckedOutAssets.Location = New System.Drawing.Point(3, 113)
        Me.btnCheckedOutAssets.Name = "btnCheckedOutAssets"
        Me.btnCheckedOutAssets.Size = New System.Drawing.Size(296, 39)
        Me.btnCheckedOutAssets.TabIndex = 4
        Me.btnCheckedOutAssets.Text = "Checked Out Assets"
        Me.btnCheckedOutAssets.UseVisualStyleBackColor = True
        '
        'btnCheckedInAssets
        '
        Me.btnCheckedInAssets.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckedInAssets.Location = New System.Drawing.Point(3, 68)
        Me.btnCheckedInAssets.Name = "btnCheckedInAssets"
        Me.btnCheckedInAssets.Size = New System.Drawing.Size(296, 39)
        Me.btnCheckedInAssets.TabIndex = 5
        Me.btnCheckedInAssets.Text = "Checked In Assets"
        Me.btnCheckedInAssets.UseVisualStyleBackColor = True
        '
        'btnActionLog
        '
        Me.btnActionLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActionLog.Location = New System.Drawing.Point(3, 248)
        Me.btnActionLog.Name = "btnActionLog"
        Me.btnActionLog.Size = New System.Drawing.Size(296, 39)
        Me.btnActionLog.TabIndex = 6
        Me.btnActionLog.Text = "Action Log"
        Me.btnActionLog.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.MistyRose
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(12, 413)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(277, 39)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'btnMonthlyInspection
        '
        Me.btnMonthlyInspection.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMonthlyInspection.Location = New System.Drawing.Point(3, 293)
        Me.btnMonthlyInspection.Name = "btnMonthlyInspection"
        Me.btnMonthlyInspection.Size = New System.Drawing.Size(296, 39)
        Me.btnMonthlyInspection.TabIndex = 8
        Me.btnMonthlyInspection.Text = "Monthly Inspection"
        Me.btnMonthlyInspection.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(3, 338)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(296, 39)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Qrtrly-Semi Inspection"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmDXReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(303, 481)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnMonthlyInspection)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCheckedInAssets)
        Me.Controls.Add(Me.btnActionLog)
        Me.Controls.Add(Me.btnCheckedOutAssets)
        Me.Controls.Add(Me.btnAllAssets)
        Me.Controls.Add(Me.btnInventories)
        Me.Controls.Add(Me.btnAllEmployees)
        Me.Name = "frmDXReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reports"
        Me.cmsRightClick.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAllAssets As System.Windows.Forms.Button
    Friend WithEvents btnAllEmployees As System.Windows.Forms.Button
    Friend WithEvents btnInventories As System.Windows.Forms.Button
    Friend WithEvents btnCheckedOutAssets As System.Windows.Forms.Button
    Friend WithEvents btnCheckedInAssets As System.Windows.Forms.Button
    Friend WithEvents btnActionLog As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents cmsRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMonthlyInspection As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
