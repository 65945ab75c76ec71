<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTagAssociation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTagAssociation))
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tpAssets = New System.Windows.Forms.TabPage()
        Me.btnViewAsset = New System.Windows.Forms.Button()
        Me.btnReadTag = New System.Windows.Forms.Button()
        Me.lblAssetCount = New System.Windows.Forms.Label()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnDeleteAsset = New System.Windows.Forms.Button()
        Me.btnEditAsset = New System.Windows.Forms.Button()
        Me.btnNewAsset = New System.Windows.Forms.Button()
        Me.lvAssets = New System.Windows.Forms.ListView()
        Me.chTagID = New System.Windows.Forms.ColumnHeader()
        Me.chSerialNumber = New System.Windows.Forms.ColumnHeader()
        Me.chAssetType = New System.Windows.Forms.ColumnHeader()
        Me.chDisposition = New System.Windows.Forms.ColumnHeader()
        Me.chShift1 = New System.Windows.Forms.ColumnHeader()
        Me.chMthlyInspDte = New System.Windows.Forms.ColumnHeader()
        Me.chQtrInspDte = New System.Windows.Forms.ColumnHeader()
        Me.chSemiInspDte = New System.Windows.Forms.ColumnHeader()
        Me.tpEmployees = New System.Windows.Forms.TabPage()
        Me.btnViewEmployee = New System.Windows.Forms.Button()
        Me.btnReadTag2 = New System.Windows.Forms.Button()
        Me.lblEmployeeCount = New System.Windows.Forms.Label()
        Me.btnExitEmployee = New System.Windows.Forms.Button()
        Me.btnDeleteEmployee = New System.Windows.Forms.Button()
        Me.btnEditEmployee = New System.Windows.Forms.Button()
        Me.btnNewEmployee = New System.Windows.Forms.Button()
        Me.lvEmployees = New System.Windows.Forms.ListView()
        Me.chEmpTagID = New System.Windows.Forms.ColumnHeader()
        Me.chFirstName = New System.Windows.Forms.ColumnHeader()
        Me.chLastName = New System.Windows.Forms.ColumnHeader()
        Me.chShift = New System.Windows.Forms.ColumnHeader()
        Me.tabMain.SuspendLayout()
        Me.tpAssets.SuspendLayout()
        Me.tpEmployees.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tpAssets)
        Me.tabMain.Controls.Add(Me.tpEmployees)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(797, 404)
        Me.tabMain.TabIndex = 0
        '
        'tpAssets
        '
        Me.tpAssets.Controls.Add(Me.btnViewAsset)
        Me.tpAssets.Controls.Add(Me.btnReadTag)
        Me.tpAssets.Controls.Add(Me.lblAssetCount)
        Me.tpAssets.Controls.Add(Me.btnExit)
        Me.tpAssets.Controls.Add(Me.btnDeleteAsset)
        Me.tpAssets.Controls.Add(Me.btnEditAsset)
        Me.tpAssets.Controls.Add(Me.btnNewAsset)
        Me.tpAssets.Controls.Add(Me.lvAssets)
        Me.tpAssets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpAssets.Location = New System.Drawing.Point(4, 25)
        Me.tpAssets.Name = "tpAssets"
        Me.tpAssets.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAssets.Size = New System.Drawing.Size(789, 375)
        Me.tpAssets.TabIndex = 1
        Me.tpAssets.Text = "Assets"
        Me.tpAssets.UseVisualStyleBackColor = True
        '
        'btnViewAsset
        '
        Me.btnViewAsset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewAsset.Location = New System.Drawing.Point(414, 332)
        Me.btnViewAsset.Name = "btnViewAsset"
        Me.btnViewAsset.Size = New System.Drawing.Size(110, 23)
        Me.btnViewAsset.TabIndex = 24
        Me.btnViewAsset.Text = "View"
        Me.btnViewAsset.UseVisualStyleBackColor = True
        '
        'btnReadTag
        '
        Me.btnReadTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReadTag.Location = New System.Drawing.Point(18, 283)
        Me.btnReadTag.Name = "btnReadTag"
        Me.btnReadTag.Size = New System.Drawing.Size(122, 23)
        Me.btnReadTag.TabIndex = 23
        Me.btnReadTag.Text = "Read A Tag"
        Me.btnReadTag.UseVisualStyleBackColor = True
        Me.btnReadTag.Visible = False
        '
        'lblAssetCount
        '
        Me.lblAssetCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAssetCount.Location = New System.Drawing.Point(513, 286)
        Me.lblAssetCount.Name = "lblAssetCount"
        Me.lblAssetCount.Size = New System.Drawing.Size(125, 17)
        Me.lblAssetCount.TabIndex = 22
        Me.lblAssetCount.Text = "0 Asset Records"
        Me.lblAssetCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(546, 330)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(110, 27)
        Me.btnExit.TabIndex = 21
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnDeleteAsset
        '
        Me.btnDeleteAsset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAsset.Location = New System.Drawing.Point(282, 330)
        Me.btnDeleteAsset.Name = "btnDeleteAsset"
        Me.btnDeleteAsset.Size = New System.Drawing.Size(110, 27)
        Me.btnDeleteAsset.TabIndex = 20
        Me.btnDeleteAsset.Text = "Delete"
        Me.btnDeleteAsset.UseVisualStyleBackColor = True
        '
        'btnEditAsset
        '
        Me.btnEditAsset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditAsset.Location = New System.Drawing.Point(150, 330)
        Me.btnEditAsset.Name = "btnEditAsset"
        Me.btnEditAsset.Size = New System.Drawing.Size(110, 27)
        Me.btnEditAsset.TabIndex = 19
        Me.btnEditAsset.Text = "Edit"
        Me.btnEditAsset.UseVisualStyleBackColor = True
        '
        'btnNewAsset
        '
        Me.btnNewAsset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewAsset.Location = New System.Drawing.Point(18, 330)
        Me.btnNewAsset.Name = "btnNewAsset"
        Me.btnNewAsset.Size = New System.Drawing.Size(110, 27)
        Me.btnNewAsset.TabIndex = 18
        Me.btnNewAsset.Text = "Create New"
        Me.btnNewAsset.UseVisualStyleBackColor = True
        '
        'lvAssets
        '
        Me.lvAssets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTagID, Me.chSerialNumber, Me.chShift1, Me.chAssetType, Me.chDisposition, Me.chMthlyInspDte, Me.chQtrInspDte, Me.chSemiInspDte})
        Me.lvAssets.FullRowSelect = True
        Me.lvAssets.Location = New System.Drawing.Point(3, 3)
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(783, 274)
        Me.lvAssets.TabIndex = 15
        Me.lvAssets.UseCompatibleStateImageBehavior = False
        Me.lvAssets.View = System.Windows.Forms.View.Details
        '
        'chTagID
        '
        Me.chTagID.Text = "TagID"
        Me.chTagID.Width = 116
        '
        'chSerialNumber
        '
        Me.chSerialNumber.Text = "Serial Number"
        Me.chSerialNumber.Width = 100
        '
        'chAssetType
        '
        Me.chAssetType.Text = "Asset Type"
        Me.chAssetType.Width = 138
        '
        'chDisposition
        '
        Me.chDisposition.Text = "Disposition"
        Me.chDisposition.Width = 69
        '
        'chShift1
        '
        Me.chShift1.Text = "Weapon #"
        Me.chShift1.Width = 104
        '
        'chMthlyInspDte
        '
        Me.chMthlyInspDte.Text = "Mthly Insp Dte"
        Me.chMthlyInspDte.Width = 90
        '
        'chQtrInspDte
        '
        Me.chQtrInspDte.Text = "Qtr Insp Dte"
        Me.chQtrInspDte.Width = 90
        '
        'chSemiInspDte
        '
        Me.chSemiInspDte.Text = "Semi Insp Dte"
        Me.chSemiInspDte.Width = 90
        '
        'tpEmployees
        '
        Me.tpEmployees.Controls.Add(Me.btnViewEmployee)
        Me.tpEmployees.Controls.Add(Me.btnReadTag2)
        Me.tpEmployees.Controls.Add(Me.lblEmployeeCount)
        Me.tpEmployees.Controls.Add(Me.btnExitEmployee)
        Me.tpEmployees.Controls.Add(Me.btnDeleteEmployee)
        Me.tpEmployees.Controls.Add(Me.btnEditEmployee)
        Me.tpEmployees.Controls.Add(Me.btnNewEmployee)
        Me.tpEmployees.Controls.Add(Me.lvEmployees)
        Me.tpEmployees.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpEmployees.Location = New System.Drawing.Point(4, 25)
        Me.tpEmployees.Name = "tpEmployees"
        Me.tpEmployees.Padding = New System.Windows.Forms.Padding(3)
        Me.tpEmployees.Size = New System.Drawing.Size(789, 375)
        Me.tpEmployees.TabIndex = 0
        Me.tpEmployees.Text = "Employees"
        Me.tpEmployees.UseVisualStyleBackColor = True
        '
        'btnViewEmployee
        '
        Me.btnViewEmployee.Location = New System.Drawing.Point(449, 325)
        Me.btnViewEmployee.Name = "btnViewEmployee"
        Me.btnViewEmployee.Size = New System.Drawing.Size(122, 27)
        Me.btnViewEmployee.TabIndex = 29
        Me.btnViewEmployee.Text = "View"
        Me.btnViewEmployee.UseVisualStyleBackColor = True
        '
        'btnReadTag2
        '
        Me.btnReadTag2.Location = New System.Drawing.Point(14, 282)
        Me.btnReadTag2.Name = "btnReadTag2"
        Me.btnReadTag2.Size = New System.Drawing.Size(122, 23)
        Me.btnReadTag2.TabIndex = 28
        Me.btnReadTag2.Text = "Read A Tag"
        Me.btnReadTag2.UseVisualStyleBackColor = True
        Me.btnReadTag2.Visible = False
        '
        'lblEmployeeCount
        '
        Me.lblEmployeeCount.AutoSize = True
        Me.lblEmployeeCount.Location = New System.Drawing.Point(544, 282)
        Me.lblEmployeeCount.Name = "lblEmployeeCount"
        Me.lblEmployeeCount.Size = New System.Drawing.Size(107, 16)
        Me.lblEmployeeCount.TabIndex = 27
        Me.lblEmployeeCount.Text = "0 Asset Records"
        Me.lblEmployeeCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnExitEmployee
        '
        Me.btnExitEmployee.Location = New System.Drawing.Point(622, 325)
        Me.btnExitEmployee.Name = "btnExitEmployee"
        Me.btnExitEmployee.Size = New System.Drawing.Size(122, 27)
        Me.btnExitEmployee.TabIndex = 26
        Me.btnExitEmployee.Text = "Exit"
        Me.btnExitEmployee.UseVisualStyleBackColor = True
        '
        'btnDeleteEmployee
        '
        Me.btnDeleteEmployee.Location = New System.Drawing.Point(304, 325)
        Me.btnDeleteEmployee.Name = "btnDeleteEmployee"
        Me.btnDeleteEmployee.Size = New System.Drawing.Size(122, 27)
        Me.btnDeleteEmployee.TabIndex = 25
        Me.btnDeleteEmployee.Text = "Delete"
        Me.btnDeleteEmployee.UseVisualStyleBackColor = True
        '
        'btnEditEmployee
        '
        Me.btnEditEmployee.Location = New System.Drawing.Point(159, 325)
        Me.btnEditEmployee.Name = "btnEditEmployee"
        Me.btnEditEmployee.Size = New System.Drawing.Size(122, 27)
        Me.btnEditEmployee.TabIndex = 24
        Me.btnEditEmployee.Text = "Edit"
        Me.btnEditEmployee.UseVisualStyleBackColor = True
        '
        'btnNewEmployee
        '
        Me.btnNewEmployee.Location = New System.Drawing.Point(14, 325)
        Me.btnNewEmployee.Name = "btnNewEmployee"
        Me.btnNewEmployee.Size = New System.Drawing.Size(122, 27)
        Me.btnNewEmployee.TabIndex = 23
        Me.btnNewEmployee.Text = "Create New"
        Me.btnNewEmployee.UseVisualStyleBackColor = True
        '
        'lvEmployees
        '
        Me.lvEmployees.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chEmpTagID, Me.chFirstName, Me.chLastName, Me.chShift})
        Me.lvEmployees.Dock = System.Windows.Forms.DockStyle.Top
        Me.lvEmployees.FullRowSelect = True
        Me.lvEmployees.Location = New System.Drawing.Point(3, 3)
        Me.lvEmployees.Name = "lvEmployees"
        Me.lvEmployees.Size = New System.Drawing.Size(783, 263)
        Me.lvEmployees.TabIndex = 0
        Me.lvEmployees.UseCompatibleStateImageBehavior = False
        Me.lvEmployees.View = System.Windows.Forms.View.Details
        '
        'chEmpTagID
        '
        Me.chEmpTagID.Text = "TagID"
        Me.chEmpTagID.Width = 139
        '
        'chFirstName
        '
        Me.chFirstName.Text = "First Name"
        Me.chFirstName.Width = 149
        '
        'chLastName
        '
        Me.chLastName.Text = "Last Name"
        Me.chLastName.Width = 136
        '
        'chShift
        '
        Me.chShift.Text = "Shift"
        '
        'frmTagAssociation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(797, 404)
        Me.Controls.Add(Me.tabMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTagAssociation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tag Association"
        Me.tabMain.ResumeLayout(False)
        Me.tpAssets.ResumeLayout(False)
        Me.tpEmployees.ResumeLayout(False)
        Me.tpEmployees.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tpAssets As System.Windows.Forms.TabPage
    Friend WithEvents tpEmployees As System.Windows.Forms.TabPage
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents chTagID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chAssetType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDisposition As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnNewAsset As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAsset As System.Windows.Forms.Button
    Friend WithEvents btnEditAsset As System.Windows.Forms.Button
    Friend WithEvents lvEmployees As System.Windows.Forms.ListView
    Friend WithEvents lblAssetCount As System.Windows.Forms.Label
    Friend WithEvents lblEmployeeCount As System.Windows.Forms.Label
    Friend WithEvents btnExitEmployee As System.Windows.Forms.Button
    Friend WithEvents btnDeleteEmployee As System.Windows.Forms.Button
    Friend WithEvents btnEditEmployee As System.Windows.Forms.Button
    Friend WithEvents btnNewEmployee As System.Windows.Forms.Button
    Friend WithEvents chFirstName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLastName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chEmpTagID As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnReadTag As System.Windows.Forms.Button
    Friend WithEvents chShift As System.Windows.Forms.ColumnHeader
    Friend WithEvents chShift1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnReadTag2 As System.Windows.Forms.Button
    Friend WithEvents btnViewAsset As System.Windows.Forms.Button
    Friend WithEvents chMthlyInspDte As System.Windows.Forms.ColumnHeader
    Friend WithEvents chQtrInspDte As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSemiInspDte As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnViewEmployee As System.Windows.Forms.Button
End Class
