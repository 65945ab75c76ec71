<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditEmployee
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditEmployee))
        Me.llStartReader = New System.Windows.Forms.LinkLabel()
        Me.lblStatusMessage = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.tmrScanFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslReaderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTagID = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboHandGunSerialNumber = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvQualifications = New System.Windows.Forms.ListView()
        Me.chQualification = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtEmployeeID = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtShift = New System.Windows.Forms.TextBox()
        Me.chkSuperVisor = New System.Windows.Forms.CheckBox()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'llStartReader
        '
        Me.llStartReader.AutoSize = True
        Me.llStartReader.Location = New System.Drawing.Point(12, 218)
        Me.llStartReader.Name = "llStartReader"
        Me.llStartReader.Size = New System.Drawing.Size(95, 13)
        Me.llStartReader.TabIndex = 32
        Me.llStartReader.TabStop = True
        Me.llStartReader.Text = "Start RFID Reader"
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusMessage.Location = New System.Drawing.Point(0, 270)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(545, 26)
        Me.lblStatusMessage.TabIndex = 31
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(50, 235)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(114, 24)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(228, 218)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(114, 41)
        Me.btnSave.TabIndex = 29
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'tmrScanFlasher
        '
        '
        'StatusStrip
        '
        Me.StatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsslReaderStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 296)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(545, 30)
        Me.StatusStrip.TabIndex = 33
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
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(59, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 12)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "First Name"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(102, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 12)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Tag ID"
        '
        'lblTagID
        '
        Me.lblTagID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagID.Location = New System.Drawing.Point(165, 9)
        Me.lblTagID.Name = "lblTagID"
        Me.lblTagID.Size = New System.Drawing.Size(162, 17)
        Me.lblTagID.TabIndex = 35
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(165, 35)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(178, 20)
        Me.txtFirstName.TabIndex = 34
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(59, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 12)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Last Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(165, 63)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(178, 20)
        Me.txtLastName.TabIndex = 38
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(20, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 18)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Handgun Serial Number"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboHandGunSerialNumber
        '
        Me.cboHandGunSerialNumber.FormattingEnabled = True
        Me.cboHandGunSerialNumber.Location = New System.Drawing.Point(165, 119)
        Me.cboHandGunSerialNumber.Name = "cboHandGunSerialNumber"
        Me.cboHandGunSerialNumber.Size = New System.Drawing.Size(177, 21)
        Me.cboHandGunSerialNumber.TabIndex = 42
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(374, 1)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(137, 43)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Qualifications"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label7.Visible = False
        '
        'lvQualifications
        '
        Me.lvQualifications.CheckBoxes = True
        Me.lvQualifications.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chQualification})
        Me.lvQualifications.FullRowSelect = True
        Me.lvQualifications.Location = New System.Drawing.Point(378, 47)
        Me.lvQualifications.Name = "lvQualifications"
        Me.lvQualifications.Size = New System.Drawing.Size(139, 212)
        Me.lvQualifications.TabIndex = 43
        Me.lvQualifications.UseCompatibleStateImageBehavior = False
        Me.lvQualifications.View = System.Windows.Forms.View.Details
        Me.lvQualifications.Visible = False
        '
        'chQualification
        '
        Me.chQualification.Text = "Qualification"
        Me.chQualification.Width = 126
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(59, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 12)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Employee ID"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmployeeID
        '
        Me.txtEmployeeID.Location = New System.Drawing.Point(165, 91)
        Me.txtEmployeeID.Name = "txtEmployeeID"
        Me.txtEmployeeID.Size = New System.Drawing.Size(178, 20)
        Me.txtEmployeeID.TabIndex = 45
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 26)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(54, 68)
        Me.Button1.TabIndex = 47
        Me.Button1.Text = "Read Badge"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(59, 149)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 12)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Shift"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtShift
        '
        Me.txtShift.Location = New System.Drawing.Point(164, 148)
        Me.txtShift.Name = "txtShift"
        Me.txtShift.Size = New System.Drawing.Size(178, 20)
        Me.txtShift.TabIndex = 49
        '
        'chkSuperVisor
        '
        Me.chkSuperVisor.AutoSize = True
        Me.chkSuperVisor.Location = New System.Drawing.Point(164, 184)
        Me.chkSuperVisor.Name = "chkSuperVisor"
        Me.chkSuperVisor.Size = New System.Drawing.Size(76, 17)
        Me.chkSuperVisor.TabIndex = 51
        Me.chkSuperVisor.Text = "Supervisor"
        Me.chkSuperVisor.UseVisualStyleBackColor = True
        '
        'frmEditEmployee
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Linen
        Me.ClientSize = New System.Drawing.Size(545, 326)
        Me.Controls.Add(Me.chkSuperVisor)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtShift)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtEmployeeID)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvQualifications)
        Me.Controls.Add(Me.cboHandGunSerialNumber)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTagID)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.llStartReader)
        Me.Controls.Add(Me.lblStatusMessage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditEmployee"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmEditEmployee"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents llStartReader As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents tmrScanFlasher As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTagID As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboHandGunSerialNumber As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvQualifications As System.Windows.Forms.ListView
    Friend WithEvents chQualification As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtEmployeeID As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtShift As System.Windows.Forms.TextBox
    Friend WithEvents chkSuperVisor As System.Windows.Forms.CheckBox
End Class
