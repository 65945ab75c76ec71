<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartUp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartUp))
        Me.btnInventory = New System.Windows.Forms.Button
        Me.btnCheckOut = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnInitialization = New System.Windows.Forms.Button
        Me.btnSetup = New System.Windows.Forms.Button
        Me.btnReports = New System.Windows.Forms.Button
        Me.btnSynchHandHeld = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.llCurrentInventory = New System.Windows.Forms.LinkLabel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.llDuplicateBadge = New System.Windows.Forms.LinkLabel
        Me.llLocationReport = New System.Windows.Forms.LinkLabel
        Me.btnWorkDisconnected = New System.Windows.Forms.Button
        Me.btnSyncRemoteData = New System.Windows.Forms.Button
        Me.lblConnectionStatus = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnInventory
        '
        Me.btnInventory.BackColor = System.Drawing.Color.Turquoise
        Me.btnInventory.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInventory.Location = New System.Drawing.Point(75, 113)
        Me.btnInventory.Name = "btnInventory"
        Me.btnInventory.Size = New System.Drawing.Size(233, 40)
        Me.btnInventory.TabIndex = 0
        Me.btnInventory.Text = "Inventory"
        Me.btnInventory.UseVisualStyleBackColor = False
        '
        'btnCheckOut
        '
        Me.btnCheckOut.BackColor = System.Drawing.Color.LightPink
        Me.btnCheckOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckOut.Location = New System.Drawing.Point(75, 159)
        Me.btnCheckOut.Name = "btnCheckOut"
        Me.btnCheckOut.Size = New System.Drawing.Size(233, 40)
        Me.btnCheckOut.TabIndex = 1
        Me.btnCheckOut.Text = "Check In / Check Out"
        Me.btnCheckOut.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Image = My.Resources.Resources.renletrologo_Trans
        Me.PictureBox1.Location = New System.Drawing.Point(314, -3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(68, 46)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.CyriLin
        Me.PictureBox2.Location = New System.Drawing.Point(107, -4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(167, 40)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(75, 418)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(233, 36)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnInitialization
        '
        Me.btnInitialization.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnInitialization.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInitialization.Location = New System.Drawing.Point(75, 207)
        Me.btnInitialization.Name = "btnInitialization"
        Me.btnInitialization.Size = New System.Drawing.Size(233, 40)
        Me.btnInitialization.TabIndex = 5
        Me.btnInitialization.Text = "Tag Initialization"
        Me.btnInitialization.UseVisualStyleBackColor = False
        '
        'btnSetup
        '
        Me.btnSetup.BackColor = System.Drawing.Color.AliceBlue
        Me.btnSetup.Location = New System.Drawing.Point(75, 368)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(233, 28)
        Me.btnSetup.TabIndex = 6
        Me.btnSetup.Text = "Setup"
        Me.btnSetup.UseVisualStyleBackColor = False
        '
        'btnReports
        '
        Me.btnReports.BackColor = System.Drawing.Color.Khaki
        Me.btnReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReports.Location = New System.Drawing.Point(75, 255)
        Me.btnReports.Name = "btnReports"
        Me.btnReports.Size = New System.Drawing.Size(233, 40)
        Me.btnReports.TabIndex = 7
        Me.btnReports.Text = "Reports"
        Me.btnReports.UseVisualStyleBackColor = False
        '
        'btnSynchHandHeld
        '
        Me.btnSynchHandHeld.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.btnSynchHandHeld.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSynchHandHeld.Location = New System.Drawing.Point(75, 303)
        Me.btnSynchHandHeld.Name = "btnSynchHandHeld"
        Me.btnSynchHandHeld.Size = New System.Drawing.Size(233, 40)
        Me.btnSynchHandHeld.TabIndex = 8
        Me.btnSynchHandHeld.Text = "Sync HandHeld"
        Me.btnSynchHandHeld.UseVisualStyleBackColor = False
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(325, 340)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(57, 42)
        Me.btnTest.TabIndex = 9
        Me.btnTest.Text = "Fake No Database"
        Me.btnTest.UseVisualStyleBackColor = True
        Me.btnTest.Visible = False
        '
        'llCurrentInventory
        '
        Me.llCurrentInventory.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llCurrentInventory.Location = New System.Drawing.Point(82, 84)
        Me.llCurrentInventory.Name = "llCurrentInventory"
        Me.llCurrentInventory.Size = New System.Drawing.Size(212, 26)
        Me.llCurrentInventory.TabIndex = 10
        Me.llCurrentInventory.TabStop = True
        Me.llCurrentInventory.Text = "Current Inventory Summary"
        Me.llCurrentInventory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(140, 526)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(105, 13)
        Me.LinkLabel1.TabIndex = 11
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Asset (Radio) Report"
        '
        'llDuplicateBadge
        '
        Me.llDuplicateBadge.AutoSize = True
        Me.llDuplicateBadge.Location = New System.Drawing.Point(136, 478)
        Me.llDuplicateBadge.Name = "llDuplicateBadge"
        Me.llDuplicateBadge.Size = New System.Drawing.Size(120, 13)
        Me.llDuplicateBadge.TabIndex = 12
        Me.llDuplicateBadge.TabStop = True
        Me.llDuplicateBadge.Text = "Create Duplicate Badge"
        '
        'llLocationReport
        '
        Me.llLocationReport.AutoSize = True
        Me.llLocationReport.Location = New System.Drawing.Point(139, 501)
        Me.llLocationReport.Name = "llLocationReport"
        Me.llLocationReport.Size = New System.Drawing.Size(112, 13)
        Me.llLocationReport.TabIndex = 13
        Me.llLocationReport.TabStop = True
        Me.llLocationReport.Text = "Asset Location Report"
        '
        'btnWorkDisconnected
        '
        Me.btnWorkDisconnected.BackColor = System.Drawing.Color.DarkSalmon
        Me.btnWorkDisconnected.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWorkDisconnected.Location = New System.Drawing.Point(225, 558)
        Me.btnWorkDisconnected.Name = "btnWorkDisconnected"
        Me.btnWorkDisconnected.Size = New System.Drawing.Size(157, 36)
        Me.btnWorkDisconnected.TabIndex = 15
        Me.btnWorkDisconnected.Text = "Work Disconnected"
        Me.btnWorkDisconnected.UseVisualStyleBackColor = False
        '
        'btnSyncRemoteData
        '
        Me.btnSyncRemoteData.BackColor = System.Drawing.Color.DarkSalmon
        Me.btnSyncRemoteData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSyncRemoteData.Location = New System.Drawing.Point(0, 558)
        Me.btnSyncRemoteData.Name = "btnSyncRemoteData"
        Me.btnSyncRemoteData.Size = New System.Drawing.Size(157, 36)
        Me.btnSyncRemoteData.TabIndex = 16
        Me.btnSyncRemoteData.Text = "Sync Remote Data"
        Me.btnSyncRemoteData.UseVisualStyleBackColor = False
        '
        'lblConnectionStatus
        '
        Me.lblConnectionStatus.BackColor = System.Drawing.Color.DarkBlue
        Me.lblConnectionStatus.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectionStatus.ForeColor = System.Drawing.Color.Yellow
        Me.lblConnectionStatus.Location = New System.Drawing.Point(61, 57)
        Me.lblConnectionStatus.Name = "lblConnectionStatus"
        Me.lblConnectionStatus.Size = New System.Drawing.Size(247, 18)
        Me.lblConnectionStatus.TabIndex = 17
        Me.lblConnectionStatus.Text = "WORKING DISCONNECTED"
        Me.lblConnectionStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblConnectionStatus.Visible = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(0, -4)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(75, 47)
        Me.PictureBox3.TabIndex = 18
        Me.PictureBox3.TabStop = False
        '
        'frmStartUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(384, 596)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.lblConnectionStatus)
        Me.Controls.Add(Me.btnSyncRemoteData)
        Me.Controls.Add(Me.btnWorkDisconnected)
        Me.Controls.Add(Me.llLocationReport)
        Me.Controls.Add(Me.llDuplicateBadge)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.llCurrentInventory)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.btnSynchHandHeld)
        Me.Controls.Add(Me.btnReports)
        Me.Controls.Add(Me.btnSetup)
        Me.Controls.Add(Me.btnInitialization)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnCheckOut)
        Me.Controls.Add(Me.btnInventory)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmStartUp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NORVOVIK Armory Start Screen"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnInventory As System.Windows.Forms.Button
    Friend WithEvents btnCheckOut As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnInitialization As System.Windows.Forms.Button
    Friend WithEvents btnSetup As System.Windows.Forms.Button
    Friend WithEvents btnReports As System.Windows.Forms.Button
    Friend WithEvents btnSynchHandHeld As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents llCurrentInventory As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents llDuplicateBadge As System.Windows.Forms.LinkLabel
    Friend WithEvents llLocationReport As System.Windows.Forms.LinkLabel
    Friend WithEvents btnWorkDisconnected As System.Windows.Forms.Button
    Friend WithEvents btnSyncRemoteData As System.Windows.Forms.Button
    Friend WithEvents lblConnectionStatus As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
End Class
