<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckInOut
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
        Me.lblCount = New System.Windows.Forms.Label()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslReaderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrScanFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.btnCheckIn = New System.Windows.Forms.Button()
        Me.btnCheckOut = New System.Windows.Forms.Button()
        Me.gbCurrentEmployee = New System.Windows.Forms.GroupBox()
        Me.lblTagID = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lvAssets = New System.Windows.Forms.ListView()
        Me.chTagID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chSerialNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chAssetType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chDisposition = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chDateIn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chDateOut = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chCurrentUser = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.rbDuty = New System.Windows.Forms.RadioButton()
        Me.rbTraining = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rbMisc = New System.Windows.Forms.RadioButton()
        Me.rbRepair = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.llStartReader = New System.Windows.Forms.LinkLabel()
        Me.btnCkOutLoc = New System.Windows.Forms.Button()
        Me.chShift = New System.Windows.Forms.ColumnHeader()
        Me.StatusStrip.SuspendLayout()
        Me.gbCurrentEmployee.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(529, 496)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(39, 13)
        Me.lblCount.TabIndex = 18
        Me.lblCount.Text = "Label1"
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(541, 223)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 16
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        Me.btnStop.Visible = False
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(541, 252)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 15
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        Me.btnStart.Visible = False
        '
        'StatusStrip
        '
        Me.StatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsslReaderStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 448)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(753, 50)
        Me.StatusStrip.TabIndex = 20
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(66, 45)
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
        Me.tsslReaderStatus.Name = "tsslReaderStatus"
        Me.tsslReaderStatus.Size = New System.Drawing.Size(180, 45)
        Me.tsslReaderStatus.Text = "<Status>"
        '
        'btnCheckIn
        '
        Me.btnCheckIn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCheckIn.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckIn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCheckIn.ImageKey = "ArrowLeftRed.png"
        Me.btnCheckIn.Location = New System.Drawing.Point(25, 18)
        Me.btnCheckIn.Name = "btnCheckIn"
        Me.btnCheckIn.Size = New System.Drawing.Size(169, 45)
        Me.btnCheckIn.TabIndex = 22
        Me.btnCheckIn.Text = "Check In"
        Me.btnCheckIn.UseVisualStyleBackColor = False
        '
        'btnCheckOut
        '
        Me.btnCheckOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckOut.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCheckOut.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCheckOut.ImageKey = "ArrowRightGreen.png"
        Me.btnCheckOut.Location = New System.Drawing.Point(542, 18)
        Me.btnCheckOut.Name = "btnCheckOut"
        Me.btnCheckOut.Size = New System.Drawing.Size(169, 45)
        Me.btnCheckOut.TabIndex = 23
        Me.btnCheckOut.Text = "Check Out"
        Me.btnCheckOut.UseVisualStyleBackColor = False
        '
        'gbCurrentEmployee
        '
        Me.gbCurrentEmployee.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCurrentEmployee.BackColor = System.Drawing.SystemColors.Control
        Me.gbCurrentEmployee.Controls.Add(Me.lblTagID)
        Me.gbCurrentEmployee.Controls.Add(Me.lblName)
        Me.gbCurrentEmployee.Location = New System.Drawing.Point(25, 76)
        Me.gbCurrentEmployee.Name = "gbCurrentEmployee"
        Me.gbCurrentEmployee.Size = New System.Drawing.Size(686, 52)
        Me.gbCurrentEmployee.TabIndex = 24
        Me.gbCurrentEmployee.TabStop = False
        Me.gbCurrentEmployee.Text = "Employee Information"
        '
        'lblTagID
        '
        Me.lblTagID.BackColor = System.Drawing.SystemColors.Control
        Me.lblTagID.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagID.ForeColor = System.Drawing.Color.DarkMagenta
        Me.lblTagID.Location = New System.Drawing.Point(324, 24)
        Me.lblTagID.Name = "lblTagID"
        Me.lblTagID.Size = New System.Drawing.Size(171, 20)
        Me.lblTagID.TabIndex = 1
        Me.lblTagID.Text = "<Employee TagID>"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.DarkMagenta
        Me.lblName.Location = New System.Drawing.Point(7, 24)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(267, 20)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "<Employee Name>"
        '
        'lvAssets
        '
        Me.lvAssets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTagID, Me.chSerialNumber, Me.chShift, Me.chAssetType, Me.chDisposition, Me.chDateIn, Me.chDateOut, Me.chCurrentUser})
        Me.lvAssets.Location = New System.Drawing.Point(25, 137)
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(686, 185)
        Me.lvAssets.TabIndex = 25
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
        Me.chAssetType.Width = 93
        '
        'chDisposition
        '
        Me.chDisposition.Text = "Disposition"
        Me.chDisposition.Width = 70
        '
        'chDateIn
        '
        Me.chDateIn.Text = "Date In"
        Me.chDateIn.Width = 93
        '
        'chDateOut
        '
        Me.chDateOut.Text = "Date Out"
        '
        'chCurrentUser
        '
        Me.chCurrentUser.Text = "Current User"
        Me.chCurrentUser.Width = 77
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(314, 367)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(165, 24)
        Me.btnExit.TabIndex = 26
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.LemonChiffon
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblMessage.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(0, 425)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(753, 23)
        Me.lblMessage.TabIndex = 27
        Me.lblMessage.Text = "<Messages>"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnSave.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(541, 336)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(170, 55)
        Me.btnSave.TabIndex = 28
        Me.btnSave.Text = "S a v e"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(314, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(165, 24)
        Me.btnCancel.TabIndex = 29
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'rbDuty
        '
        Me.rbDuty.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbDuty.AutoSize = True
        Me.rbDuty.Checked = True
        Me.rbDuty.Location = New System.Drawing.Point(252, 469)
        Me.rbDuty.Name = "rbDuty"
        Me.rbDuty.Size = New System.Drawing.Size(47, 17)
        Me.rbDuty.TabIndex = 30
        Me.rbDuty.TabStop = True
        Me.rbDuty.Text = "Duty"
        Me.rbDuty.UseVisualStyleBackColor = True
        '
        'rbTraining
        '
        Me.rbTraining.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbTraining.AutoSize = True
        Me.rbTraining.Location = New System.Drawing.Point(305, 469)
        Me.rbTraining.Name = "rbTraining"
        Me.rbTraining.Size = New System.Drawing.Size(127, 17)
        Me.rbTraining.TabIndex = 31
        Me.rbTraining.Text = "OST (Offsite Training)"
        Me.rbTraining.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Red
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(218, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Red     = Already Checked Out"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Yellow
        Me.Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(218, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Yellow = Already Checked In"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.PaleGreen
        Me.Label3.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(218, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Green = Check In / Out OK"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rbMisc
        '
        Me.rbMisc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbMisc.AutoSize = True
        Me.rbMisc.Location = New System.Drawing.Point(565, 469)
        Me.rbMisc.Name = "rbMisc"
        Me.rbMisc.Size = New System.Drawing.Size(125, 17)
        Me.rbMisc.TabIndex = 35
        Me.rbMisc.TabStop = True
        Me.rbMisc.Text = "OOS (Out of Service)"
        Me.rbMisc.UseVisualStyleBackColor = True
        '
        'rbRepair
        '
        Me.rbRepair.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbRepair.AutoSize = True
        Me.rbRepair.Location = New System.Drawing.Point(438, 469)
        Me.rbRepair.Name = "rbRepair"
        Me.rbRepair.Size = New System.Drawing.Size(121, 17)
        Me.rbRepair.TabIndex = 36
        Me.rbRepair.TabStop = True
        Me.rbRepair.Text = "OSR (Offsite Repair)"
        Me.rbRepair.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.DarkSlateGray
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(25, 346)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(232, 66)
        Me.Panel1.TabIndex = 37
        '
        'llStartReader
        '
        Me.llStartReader.AutoSize = True
        Me.llStartReader.Location = New System.Drawing.Point(576, 400)
        Me.llStartReader.Name = "llStartReader"
        Me.llStartReader.Size = New System.Drawing.Size(95, 13)
        Me.llStartReader.TabIndex = 38
        Me.llStartReader.TabStop = True
        Me.llStartReader.Text = "Start RFID Reader"
        '
        'btnCkOutLoc
        '
        Me.btnCkOutLoc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCkOutLoc.Enabled = False
        Me.btnCkOutLoc.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCkOutLoc.Location = New System.Drawing.Point(314, 398)
        Me.btnCkOutLoc.Name = "btnCkOutLoc"
        Me.btnCkOutLoc.Size = New System.Drawing.Size(165, 24)
        Me.btnCkOutLoc.TabIndex = 39
        Me.btnCkOutLoc.Text = "Change Location"
        Me.btnCkOutLoc.UseVisualStyleBackColor = True
        '
        'chShift
        '
        Me.chShift.Text = "Weapon #"
        Me.chShift.Width = 85
        '
        'frmCheckInOut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(753, 498)
        Me.Controls.Add(Me.btnCkOutLoc)
        Me.Controls.Add(Me.llStartReader)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.rbRepair)
        Me.Controls.Add(Me.rbMisc)
        Me.Controls.Add(Me.rbTraining)
        Me.Controls.Add(Me.rbDuty)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lvAssets)
        Me.Controls.Add(Me.gbCurrentEmployee)
        Me.Controls.Add(Me.btnCheckOut)
        Me.Controls.Add(Me.btnCheckIn)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnStart)
        Me.Name = "frmCheckInOut"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check In / Check Out"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.gbCurrentEmployee.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrScanFlasher As System.Windows.Forms.Timer
    Friend WithEvents btnCheckIn As System.Windows.Forms.Button
    Friend WithEvents btnCheckOut As System.Windows.Forms.Button
    Friend WithEvents gbCurrentEmployee As System.Windows.Forms.GroupBox
    Friend WithEvents lblTagID As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents chTagID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chAssetType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDisposition As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDateIn As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDateOut As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCurrentUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rbDuty As System.Windows.Forms.RadioButton
    Friend WithEvents rbTraining As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rbMisc As System.Windows.Forms.RadioButton
    Friend WithEvents rbRepair As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents llStartReader As System.Windows.Forms.LinkLabel
    Friend WithEvents btnCkOutLoc As System.Windows.Forms.Button
    Friend WithEvents chShift As System.Windows.Forms.ColumnHeader
End Class
