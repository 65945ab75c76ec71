<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInventory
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboLocation = New System.Windows.Forms.ComboBox()
        Me.btnStartReader = New System.Windows.Forms.Button()
        Me.lblReaderStatus = New System.Windows.Forms.Label()
        Me.lvAssets = New System.Windows.Forms.ListView()
        Me.chType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chSerialNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chTagID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblCount = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Location"
        '
        'cboLocation
        '
        Me.cboLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocation.FormattingEnabled = True
        Me.cboLocation.Location = New System.Drawing.Point(70, 12)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(200, 21)
        Me.cboLocation.TabIndex = 1
        '
        'btnStartReader
        '
        Me.btnStartReader.Location = New System.Drawing.Point(290, 10)
        Me.btnStartReader.Name = "btnStartReader"
        Me.btnStartReader.Size = New System.Drawing.Size(100, 23)
        Me.btnStartReader.TabIndex = 2
        Me.btnStartReader.Text = "Start Reader"
        Me.btnStartReader.UseVisualStyleBackColor = True
        '
        'lblReaderStatus
        '
        Me.lblReaderStatus.AutoSize = True
        Me.lblReaderStatus.Location = New System.Drawing.Point(400, 15)
        Me.lblReaderStatus.Name = "lblReaderStatus"
        Me.lblReaderStatus.Size = New System.Drawing.Size(60, 13)
        Me.lblReaderStatus.TabIndex = 3
        Me.lblReaderStatus.Text = "Stopped"
        '
        'lvAssets
        '
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chType, Me.chSerialNumber, Me.chTagID})
        Me.lvAssets.FullRowSelect = True
        Me.lvAssets.UseCompatibleStateImageBehavior = False
        Me.lvAssets.View = System.Windows.Forms.View.Details
        Me.lvAssets.Location = New System.Drawing.Point(12, 42)
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(520, 300)
        Me.lvAssets.TabIndex = 4
        '
        'chType
        '
        Me.chType.Text = "Type"
        Me.chType.Width = 150
        '
        'chSerialNumber
        '
        Me.chSerialNumber.Text = "Serial Number"
        Me.chSerialNumber.Width = 150
        '
        'chTagID
        '
        Me.chTagID.Text = "Tag ID"
        Me.chTagID.Width = 180
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(12, 352)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(80, 13)
        Me.lblCount.TabIndex = 5
        Me.lblCount.Text = "0 assets read"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(292, 347)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(115, 25)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Save Inventory"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(417, 347)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(115, 25)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'frmInventory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 384)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboLocation)
        Me.Controls.Add(Me.btnStartReader)
        Me.Controls.Add(Me.lblReaderStatus)
        Me.Controls.Add(Me.lvAssets)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnExit)
        Me.CancelButton = Me.btnExit
        Me.Name = "frmInventory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Inventory"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboLocation As System.Windows.Forms.ComboBox
    Friend WithEvents btnStartReader As System.Windows.Forms.Button
    Friend WithEvents lblReaderStatus As System.Windows.Forms.Label
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTagID As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
End Class
