<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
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
        Me.gbSettings = New System.Windows.Forms.GroupBox()
        Me.lblSet0 = New System.Windows.Forms.Label()
        Me.txtDBServerName = New System.Windows.Forms.TextBox()
        Me.lblSet1 = New System.Windows.Forms.Label()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.lblSet2 = New System.Windows.Forms.Label()
        Me.txtDBUserID = New System.Windows.Forms.TextBox()
        Me.lblSet3 = New System.Windows.Forms.Label()
        Me.txtDBPassWord = New System.Windows.Forms.TextBox()
        Me.lblSet4 = New System.Windows.Forms.Label()
        Me.txtSQLCEFileLocation = New System.Windows.Forms.TextBox()
        Me.lblSet5 = New System.Windows.Forms.Label()
        Me.txtHandHeldPath = New System.Windows.Forms.TextBox()
        Me.lblSet6 = New System.Windows.Forms.Label()
        Me.cboReaderType = New System.Windows.Forms.ComboBox()
        Me.lblSet7 = New System.Windows.Forms.Label()
        Me.txtS002ComPort = New System.Windows.Forms.TextBox()
        Me.lblSet8 = New System.Windows.Forms.Label()
        Me.txtL400IPAddress = New System.Windows.Forms.TextBox()
        Me.lblSet9 = New System.Windows.Forms.Label()
        Me.txtInventoryAntennaPower = New System.Windows.Forms.TextBox()
        Me.lblSet10 = New System.Windows.Forms.Label()
        Me.txtCheckOutWindowAntennaPower = New System.Windows.Forms.TextBox()
        Me.chkL400UseUSB = New System.Windows.Forms.CheckBox()
        Me.chkIsBaseStation = New System.Windows.Forms.CheckBox()
        Me.gbAdmin = New System.Windows.Forms.GroupBox()
        Me.lblUsers = New System.Windows.Forms.Label()
        Me.lbUsers = New System.Windows.Forms.ListBox()
        Me.btnAddUser = New System.Windows.Forms.Button()
        Me.btnEditUser = New System.Windows.Forms.Button()
        Me.btnDeleteUser = New System.Windows.Forms.Button()
        Me.lblAssetTypes = New System.Windows.Forms.Label()
        Me.lbAssetTypes = New System.Windows.Forms.ListBox()
        Me.txtAssetType = New System.Windows.Forms.TextBox()
        Me.chkUseDates = New System.Windows.Forms.CheckBox()
        Me.btnAddAssetType = New System.Windows.Forms.Button()
        Me.btnDeleteAssetType = New System.Windows.Forms.Button()
        Me.lblQualifications = New System.Windows.Forms.Label()
        Me.lbQualifications = New System.Windows.Forms.ListBox()
        Me.txtQualification = New System.Windows.Forms.TextBox()
        Me.btnAddQualification = New System.Windows.Forms.Button()
        Me.btnDeleteQualification = New System.Windows.Forms.Button()
        Me.lblLocations = New System.Windows.Forms.Label()
        Me.lbLocations = New System.Windows.Forms.ListBox()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.btnAddLocation = New System.Windows.Forms.Button()
        Me.btnDeleteLocation = New System.Windows.Forms.Button()
        Me.btnBackUp = New System.Windows.Forms.Button()
        Me.btnUpdateDates = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbSettings.SuspendLayout()
        Me.gbAdmin.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbSettings
        '
        Me.gbSettings.Controls.Add(Me.lblSet0)
        Me.gbSettings.Controls.Add(Me.txtDBServerName)
        Me.gbSettings.Controls.Add(Me.lblSet1)
        Me.gbSettings.Controls.Add(Me.txtDBName)
        Me.gbSettings.Controls.Add(Me.lblSet2)
        Me.gbSettings.Controls.Add(Me.txtDBUserID)
        Me.gbSettings.Controls.Add(Me.lblSet3)
        Me.gbSettings.Controls.Add(Me.txtDBPassWord)
        Me.gbSettings.Controls.Add(Me.lblSet4)
        Me.gbSettings.Controls.Add(Me.txtSQLCEFileLocation)
        Me.gbSettings.Controls.Add(Me.lblSet5)
        Me.gbSettings.Controls.Add(Me.txtHandHeldPath)
        Me.gbSettings.Controls.Add(Me.lblSet6)
        Me.gbSettings.Controls.Add(Me.cboReaderType)
        Me.gbSettings.Controls.Add(Me.lblSet7)
        Me.gbSettings.Controls.Add(Me.txtS002ComPort)
        Me.gbSettings.Controls.Add(Me.lblSet8)
        Me.gbSettings.Controls.Add(Me.txtL400IPAddress)
        Me.gbSettings.Controls.Add(Me.lblSet9)
        Me.gbSettings.Controls.Add(Me.txtInventoryAntennaPower)
        Me.gbSettings.Controls.Add(Me.lblSet10)
        Me.gbSettings.Controls.Add(Me.txtCheckOutWindowAntennaPower)
        Me.gbSettings.Controls.Add(Me.chkL400UseUSB)
        Me.gbSettings.Controls.Add(Me.chkIsBaseStation)
        Me.gbSettings.Location = New System.Drawing.Point(12, 12)
        Me.gbSettings.Name = "gbSettings"
        Me.gbSettings.Size = New System.Drawing.Size(330, 420)
        Me.gbSettings.TabIndex = 0
        Me.gbSettings.Text = "Settings"
        '
        'lblSet0
        '
        Me.lblSet0.AutoSize = True
        Me.lblSet0.Location = New System.Drawing.Point(10, 28)
        Me.lblSet0.Name = "lblSet0"
        Me.lblSet0.Size = New System.Drawing.Size(95, 13)
        Me.lblSet0.TabIndex = 0
        Me.lblSet0.Text = "Database Server"
        '
        'txtDBServerName
        '
        Me.txtDBServerName.Location = New System.Drawing.Point(170, 25)
        Me.txtDBServerName.Name = "txtDBServerName"
        Me.txtDBServerName.Size = New System.Drawing.Size(150, 20)
        Me.txtDBServerName.TabIndex = 1
        '
        'lblSet1
        '
        Me.lblSet1.AutoSize = True
        Me.lblSet1.Location = New System.Drawing.Point(10, 56)
        Me.lblSet1.Name = "lblSet1"
        Me.lblSet1.Size = New System.Drawing.Size(83, 13)
        Me.lblSet1.TabIndex = 2
        Me.lblSet1.Text = "Database Name"
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(170, 53)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(150, 20)
        Me.txtDBName.TabIndex = 3
        '
        'lblSet2
        '
        Me.lblSet2.AutoSize = True
        Me.lblSet2.Location = New System.Drawing.Point(10, 84)
        Me.lblSet2.Name = "lblSet2"
        Me.lblSet2.Size = New System.Drawing.Size(83, 13)
        Me.lblSet2.TabIndex = 4
        Me.lblSet2.Text = "Database User"
        '
        'txtDBUserID
        '
        Me.txtDBUserID.Location = New System.Drawing.Point(170, 81)
        Me.txtDBUserID.Name = "txtDBUserID"
        Me.txtDBUserID.Size = New System.Drawing.Size(150, 20)
        Me.txtDBUserID.TabIndex = 5
        '
        'lblSet3
        '
        Me.lblSet3.AutoSize = True
        Me.lblSet3.Location = New System.Drawing.Point(10, 112)
        Me.lblSet3.Name = "lblSet3"
        Me.lblSet3.Size = New System.Drawing.Size(107, 13)
        Me.lblSet3.TabIndex = 6
        Me.lblSet3.Text = "Database Password"
        '
        'txtDBPassWord
        '
        Me.txtDBPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBPassWord.Location = New System.Drawing.Point(170, 109)
        Me.txtDBPassWord.Name = "txtDBPassWord"
        Me.txtDBPassWord.Size = New System.Drawing.Size(150, 20)
        Me.txtDBPassWord.TabIndex = 7
        '
        'lblSet4
        '
        Me.lblSet4.AutoSize = True
        Me.lblSet4.Location = New System.Drawing.Point(10, 140)
        Me.lblSet4.Name = "lblSet4"
        Me.lblSet4.Size = New System.Drawing.Size(125, 13)
        Me.lblSet4.TabIndex = 8
        Me.lblSet4.Text = "Mobile Database File"
        '
        'txtSQLCEFileLocation
        '
        Me.txtSQLCEFileLocation.Location = New System.Drawing.Point(170, 137)
        Me.txtSQLCEFileLocation.Name = "txtSQLCEFileLocation"
        Me.txtSQLCEFileLocation.Size = New System.Drawing.Size(150, 20)
        Me.txtSQLCEFileLocation.TabIndex = 9
        '
        'lblSet5
        '
        Me.lblSet5.AutoSize = True
        Me.lblSet5.Location = New System.Drawing.Point(10, 168)
        Me.lblSet5.Name = "lblSet5"
        Me.lblSet5.Size = New System.Drawing.Size(95, 13)
        Me.lblSet5.TabIndex = 10
        Me.lblSet5.Text = "Handheld Folder"
        '
        'txtHandHeldPath
        '
        Me.txtHandHeldPath.Location = New System.Drawing.Point(170, 165)
        Me.txtHandHeldPath.Name = "txtHandHeldPath"
        Me.txtHandHeldPath.Size = New System.Drawing.Size(150, 20)
        Me.txtHandHeldPath.TabIndex = 11
        '
        'lblSet6
        '
        Me.lblSet6.AutoSize = True
        Me.lblSet6.Location = New System.Drawing.Point(10, 196)
        Me.lblSet6.Name = "lblSet6"
        Me.lblSet6.Size = New System.Drawing.Size(71, 13)
        Me.lblSet6.TabIndex = 12
        Me.lblSet6.Text = "Reader Type"
        '
        'cboReaderType
        '
        Me.cboReaderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReaderType.FormattingEnabled = True
        Me.cboReaderType.Items.AddRange(New Object() {"S002", "L400"})
        Me.cboReaderType.Location = New System.Drawing.Point(170, 193)
        Me.cboReaderType.Name = "cboReaderType"
        Me.cboReaderType.Size = New System.Drawing.Size(150, 21)
        Me.cboReaderType.TabIndex = 13
        '
        'lblSet7
        '
        Me.lblSet7.AutoSize = True
        Me.lblSet7.Location = New System.Drawing.Point(10, 224)
        Me.lblSet7.Name = "lblSet7"
        Me.lblSet7.Size = New System.Drawing.Size(101, 13)
        Me.lblSet7.TabIndex = 14
        Me.lblSet7.Text = "S002 Serial Port"
        '
        'txtS002ComPort
        '
        Me.txtS002ComPort.Location = New System.Drawing.Point(170, 221)
        Me.txtS002ComPort.Name = "txtS002ComPort"
        Me.txtS002ComPort.Size = New System.Drawing.Size(150, 20)
        Me.txtS002ComPort.TabIndex = 15
        '
        'lblSet8
        '
        Me.lblSet8.AutoSize = True
        Me.lblSet8.Location = New System.Drawing.Point(10, 252)
        Me.lblSet8.Name = "lblSet8"
        Me.lblSet8.Size = New System.Drawing.Size(77, 13)
        Me.lblSet8.TabIndex = 16
        Me.lblSet8.Text = "L400 Address"
        '
        'txtL400IPAddress
        '
        Me.txtL400IPAddress.Location = New System.Drawing.Point(170, 249)
        Me.txtL400IPAddress.Name = "txtL400IPAddress"
        Me.txtL400IPAddress.Size = New System.Drawing.Size(150, 20)
        Me.txtL400IPAddress.TabIndex = 17
        '
        'lblSet9
        '
        Me.lblSet9.AutoSize = True
        Me.lblSet9.Location = New System.Drawing.Point(10, 280)
        Me.lblSet9.Name = "lblSet9"
        Me.lblSet9.Size = New System.Drawing.Size(173, 13)
        Me.lblSet9.TabIndex = 18
        Me.lblSet9.Text = "Inventory Antenna Power (mW)"
        '
        'txtInventoryAntennaPower
        '
        Me.txtInventoryAntennaPower.Location = New System.Drawing.Point(170, 277)
        Me.txtInventoryAntennaPower.Name = "txtInventoryAntennaPower"
        Me.txtInventoryAntennaPower.Size = New System.Drawing.Size(150, 20)
        Me.txtInventoryAntennaPower.TabIndex = 19
        '
        'lblSet10
        '
        Me.lblSet10.AutoSize = True
        Me.lblSet10.Location = New System.Drawing.Point(10, 308)
        Me.lblSet10.Name = "lblSet10"
        Me.lblSet10.Size = New System.Drawing.Size(173, 13)
        Me.lblSet10.TabIndex = 20
        Me.lblSet10.Text = "Check Out Antenna Power (mW)"
        '
        'txtCheckOutWindowAntennaPower
        '
        Me.txtCheckOutWindowAntennaPower.Location = New System.Drawing.Point(170, 305)
        Me.txtCheckOutWindowAntennaPower.Name = "txtCheckOutWindowAntennaPower"
        Me.txtCheckOutWindowAntennaPower.Size = New System.Drawing.Size(150, 20)
        Me.txtCheckOutWindowAntennaPower.TabIndex = 21
        '
        'chkL400UseUSB
        '
        Me.chkL400UseUSB.Location = New System.Drawing.Point(170, 333)
        Me.chkL400UseUSB.Name = "chkL400UseUSB"
        Me.chkL400UseUSB.Size = New System.Drawing.Size(150, 17)
        Me.chkL400UseUSB.TabIndex = 22
        Me.chkL400UseUSB.Text = "L400 on USB"
        Me.chkL400UseUSB.UseVisualStyleBackColor = True
        '
        'chkIsBaseStation
        '
        Me.chkIsBaseStation.Location = New System.Drawing.Point(170, 358)
        Me.chkIsBaseStation.Name = "chkIsBaseStation"
        Me.chkIsBaseStation.Size = New System.Drawing.Size(150, 17)
        Me.chkIsBaseStation.TabIndex = 23
        Me.chkIsBaseStation.Text = "Base Station"
        Me.chkIsBaseStation.UseVisualStyleBackColor = True
        '
        'gbAdmin
        '
        Me.gbAdmin.Controls.Add(Me.lblUsers)
        Me.gbAdmin.Controls.Add(Me.lbUsers)
        Me.gbAdmin.Controls.Add(Me.btnAddUser)
        Me.gbAdmin.Controls.Add(Me.btnEditUser)
        Me.gbAdmin.Controls.Add(Me.btnDeleteUser)
        Me.gbAdmin.Controls.Add(Me.lblAssetTypes)
        Me.gbAdmin.Controls.Add(Me.lbAssetTypes)
        Me.gbAdmin.Controls.Add(Me.txtAssetType)
        Me.gbAdmin.Controls.Add(Me.chkUseDates)
        Me.gbAdmin.Controls.Add(Me.btnAddAssetType)
        Me.gbAdmin.Controls.Add(Me.btnDeleteAssetType)
        Me.gbAdmin.Controls.Add(Me.lblQualifications)
        Me.gbAdmin.Controls.Add(Me.lbQualifications)
        Me.gbAdmin.Controls.Add(Me.txtQualification)
        Me.gbAdmin.Controls.Add(Me.btnAddQualification)
        Me.gbAdmin.Controls.Add(Me.btnDeleteQualification)
        Me.gbAdmin.Controls.Add(Me.lblLocations)
        Me.gbAdmin.Controls.Add(Me.lbLocations)
        Me.gbAdmin.Controls.Add(Me.txtLocation)
        Me.gbAdmin.Controls.Add(Me.btnAddLocation)
        Me.gbAdmin.Controls.Add(Me.btnDeleteLocation)
        Me.gbAdmin.Controls.Add(Me.btnBackUp)
        Me.gbAdmin.Controls.Add(Me.btnUpdateDates)
        Me.gbAdmin.Location = New System.Drawing.Point(350, 12)
        Me.gbAdmin.Name = "gbAdmin"
        Me.gbAdmin.Size = New System.Drawing.Size(560, 420)
        Me.gbAdmin.TabIndex = 1
        Me.gbAdmin.Text = "Administration"
        '
        'lblUsers
        '
        Me.lblUsers.AutoSize = True
        Me.lblUsers.Location = New System.Drawing.Point(10, 22)
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Size = New System.Drawing.Size(35, 13)
        Me.lblUsers.TabIndex = 0
        Me.lblUsers.Text = "Users"
        '
        'lbUsers
        '
        Me.lbUsers.FormattingEnabled = True
        Me.lbUsers.Location = New System.Drawing.Point(10, 40)
        Me.lbUsers.Name = "lbUsers"
        Me.lbUsers.Size = New System.Drawing.Size(130, 225)
        Me.lbUsers.TabIndex = 1
        '
        'btnAddUser
        '
        Me.btnAddUser.Location = New System.Drawing.Point(10, 272)
        Me.btnAddUser.Name = "btnAddUser"
        Me.btnAddUser.Size = New System.Drawing.Size(130, 23)
        Me.btnAddUser.TabIndex = 2
        Me.btnAddUser.Text = "Add User"
        Me.btnAddUser.UseVisualStyleBackColor = True
        '
        'btnEditUser
        '
        Me.btnEditUser.Location = New System.Drawing.Point(10, 300)
        Me.btnEditUser.Name = "btnEditUser"
        Me.btnEditUser.Size = New System.Drawing.Size(130, 23)
        Me.btnEditUser.TabIndex = 3
        Me.btnEditUser.Text = "Edit User"
        Me.btnEditUser.UseVisualStyleBackColor = True
        '
        'btnDeleteUser
        '
        Me.btnDeleteUser.Location = New System.Drawing.Point(10, 328)
        Me.btnDeleteUser.Name = "btnDeleteUser"
        Me.btnDeleteUser.Size = New System.Drawing.Size(130, 23)
        Me.btnDeleteUser.TabIndex = 4
        Me.btnDeleteUser.Text = "Delete User"
        Me.btnDeleteUser.UseVisualStyleBackColor = True
        '
        'lblAssetTypes
        '
        Me.lblAssetTypes.AutoSize = True
        Me.lblAssetTypes.Location = New System.Drawing.Point(145, 22)
        Me.lblAssetTypes.Name = "lblAssetTypes"
        Me.lblAssetTypes.Size = New System.Drawing.Size(71, 13)
        Me.lblAssetTypes.TabIndex = 5
        Me.lblAssetTypes.Text = "Asset Types"
        '
        'lbAssetTypes
        '
        Me.lbAssetTypes.FormattingEnabled = True
        Me.lbAssetTypes.Location = New System.Drawing.Point(145, 40)
        Me.lbAssetTypes.Name = "lbAssetTypes"
        Me.lbAssetTypes.Size = New System.Drawing.Size(130, 225)
        Me.lbAssetTypes.TabIndex = 6
        '
        'txtAssetType
        '
        Me.txtAssetType.Location = New System.Drawing.Point(145, 272)
        Me.txtAssetType.Name = "txtAssetType"
        Me.txtAssetType.Size = New System.Drawing.Size(130, 20)
        Me.txtAssetType.TabIndex = 7
        '
        'chkUseDates
        '
        Me.chkUseDates.Location = New System.Drawing.Point(145, 298)
        Me.chkUseDates.Name = "chkUseDates"
        Me.chkUseDates.Size = New System.Drawing.Size(130, 17)
        Me.chkUseDates.TabIndex = 8
        Me.chkUseDates.Text = "Uses Inspection Dates"
        Me.chkUseDates.UseVisualStyleBackColor = True
        '
        'btnAddAssetType
        '
        Me.btnAddAssetType.Location = New System.Drawing.Point(145, 321)
        Me.btnAddAssetType.Name = "btnAddAssetType"
        Me.btnAddAssetType.Size = New System.Drawing.Size(130, 23)
        Me.btnAddAssetType.TabIndex = 9
        Me.btnAddAssetType.Text = "Add Asset Type"
        Me.btnAddAssetType.UseVisualStyleBackColor = True
        '
        'btnDeleteAssetType
        '
        Me.btnDeleteAssetType.Location = New System.Drawing.Point(145, 349)
        Me.btnDeleteAssetType.Name = "btnDeleteAssetType"
        Me.btnDeleteAssetType.Size = New System.Drawing.Size(130, 23)
        Me.btnDeleteAssetType.TabIndex = 10
        Me.btnDeleteAssetType.Text = "Delete Asset Type"
        Me.btnDeleteAssetType.UseVisualStyleBackColor = True
        '
        'lblQualifications
        '
        Me.lblQualifications.AutoSize = True
        Me.lblQualifications.Location = New System.Drawing.Point(280, 22)
        Me.lblQualifications.Name = "lblQualifications"
        Me.lblQualifications.Size = New System.Drawing.Size(89, 13)
        Me.lblQualifications.TabIndex = 11
        Me.lblQualifications.Text = "Qualifications"
        '
        'lbQualifications
        '
        Me.lbQualifications.FormattingEnabled = True
        Me.lbQualifications.Location = New System.Drawing.Point(280, 40)
        Me.lbQualifications.Name = "lbQualifications"
        Me.lbQualifications.Size = New System.Drawing.Size(130, 225)
        Me.lbQualifications.TabIndex = 12
        '
        'txtQualification
        '
        Me.txtQualification.Location = New System.Drawing.Point(280, 272)
        Me.txtQualification.Name = "txtQualification"
        Me.txtQualification.Size = New System.Drawing.Size(130, 20)
        Me.txtQualification.TabIndex = 13
        '
        'btnAddQualification
        '
        Me.btnAddQualification.Location = New System.Drawing.Point(280, 298)
        Me.btnAddQualification.Name = "btnAddQualification"
        Me.btnAddQualification.Size = New System.Drawing.Size(130, 23)
        Me.btnAddQualification.TabIndex = 14
        Me.btnAddQualification.Text = "Add Qualification"
        Me.btnAddQualification.UseVisualStyleBackColor = True
        '
        'btnDeleteQualification
        '
        Me.btnDeleteQualification.Location = New System.Drawing.Point(280, 326)
        Me.btnDeleteQualification.Name = "btnDeleteQualification"
        Me.btnDeleteQualification.Size = New System.Drawing.Size(130, 23)
        Me.btnDeleteQualification.TabIndex = 15
        Me.btnDeleteQualification.Text = "Delete Qualification"
        Me.btnDeleteQualification.UseVisualStyleBackColor = True
        '
        'lblLocations
        '
        Me.lblLocations.AutoSize = True
        Me.lblLocations.Location = New System.Drawing.Point(415, 22)
        Me.lblLocations.Name = "lblLocations"
        Me.lblLocations.Size = New System.Drawing.Size(59, 13)
        Me.lblLocations.TabIndex = 16
        Me.lblLocations.Text = "Locations"
        '
        'lbLocations
        '
        Me.lbLocations.FormattingEnabled = True
        Me.lbLocations.Location = New System.Drawing.Point(415, 40)
        Me.lbLocations.Name = "lbLocations"
        Me.lbLocations.Size = New System.Drawing.Size(130, 225)
        Me.lbLocations.TabIndex = 17
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(415, 272)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(130, 20)
        Me.txtLocation.TabIndex = 18
        '
        'btnAddLocation
        '
        Me.btnAddLocation.Location = New System.Drawing.Point(415, 298)
        Me.btnAddLocation.Name = "btnAddLocation"
        Me.btnAddLocation.Size = New System.Drawing.Size(130, 23)
        Me.btnAddLocation.TabIndex = 19
        Me.btnAddLocation.Text = "Add Location"
        Me.btnAddLocation.UseVisualStyleBackColor = True
        '
        'btnDeleteLocation
        '
        Me.btnDeleteLocation.Location = New System.Drawing.Point(415, 326)
        Me.btnDeleteLocation.Name = "btnDeleteLocation"
        Me.btnDeleteLocation.Size = New System.Drawing.Size(130, 23)
        Me.btnDeleteLocation.TabIndex = 20
        Me.btnDeleteLocation.Text = "Delete Location"
        Me.btnDeleteLocation.UseVisualStyleBackColor = True
        '
        'btnBackUp
        '
        Me.btnBackUp.Location = New System.Drawing.Point(10, 385)
        Me.btnBackUp.Name = "btnBackUp"
        Me.btnBackUp.Size = New System.Drawing.Size(200, 25)
        Me.btnBackUp.TabIndex = 21
        Me.btnBackUp.Text = "Back Up Database"
        Me.btnBackUp.UseVisualStyleBackColor = True
        '
        'btnUpdateDates
        '
        Me.btnUpdateDates.Location = New System.Drawing.Point(220, 385)
        Me.btnUpdateDates.Name = "btnUpdateDates"
        Me.btnUpdateDates.Size = New System.Drawing.Size(200, 25)
        Me.btnUpdateDates.TabIndex = 22
        Me.btnUpdateDates.Text = "Update Inspection Dates"
        Me.btnUpdateDates.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 440)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 25)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(122, 440)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(922, 477)
        Me.Controls.Add(Me.gbSettings)
        Me.Controls.Add(Me.gbAdmin)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup"
        Me.gbSettings.ResumeLayout(False)
        Me.gbSettings.PerformLayout()
        Me.gbAdmin.ResumeLayout(False)
        Me.gbAdmin.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbSettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblSet0 As System.Windows.Forms.Label
    Friend WithEvents txtDBServerName As System.Windows.Forms.TextBox
    Friend WithEvents lblSet1 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents lblSet2 As System.Windows.Forms.Label
    Friend WithEvents txtDBUserID As System.Windows.Forms.TextBox
    Friend WithEvents lblSet3 As System.Windows.Forms.Label
    Friend WithEvents txtDBPassWord As System.Windows.Forms.TextBox
    Friend WithEvents lblSet4 As System.Windows.Forms.Label
    Friend WithEvents txtSQLCEFileLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblSet5 As System.Windows.Forms.Label
    Friend WithEvents txtHandHeldPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSet6 As System.Windows.Forms.Label
    Friend WithEvents cboReaderType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSet7 As System.Windows.Forms.Label
    Friend WithEvents txtS002ComPort As System.Windows.Forms.TextBox
    Friend WithEvents lblSet8 As System.Windows.Forms.Label
    Friend WithEvents txtL400IPAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblSet9 As System.Windows.Forms.Label
    Friend WithEvents txtInventoryAntennaPower As System.Windows.Forms.TextBox
    Friend WithEvents lblSet10 As System.Windows.Forms.Label
    Friend WithEvents txtCheckOutWindowAntennaPower As System.Windows.Forms.TextBox
    Friend WithEvents chkL400UseUSB As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsBaseStation As System.Windows.Forms.CheckBox
    Friend WithEvents gbAdmin As System.Windows.Forms.GroupBox
    Friend WithEvents lblUsers As System.Windows.Forms.Label
    Friend WithEvents lbUsers As System.Windows.Forms.ListBox
    Friend WithEvents btnAddUser As System.Windows.Forms.Button
    Friend WithEvents btnEditUser As System.Windows.Forms.Button
    Friend WithEvents btnDeleteUser As System.Windows.Forms.Button
    Friend WithEvents lblAssetTypes As System.Windows.Forms.Label
    Friend WithEvents lbAssetTypes As System.Windows.Forms.ListBox
    Friend WithEvents txtAssetType As System.Windows.Forms.TextBox
    Friend WithEvents chkUseDates As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddAssetType As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAssetType As System.Windows.Forms.Button
    Friend WithEvents lblQualifications As System.Windows.Forms.Label
    Friend WithEvents lbQualifications As System.Windows.Forms.ListBox
    Friend WithEvents txtQualification As System.Windows.Forms.TextBox
    Friend WithEvents btnAddQualification As System.Windows.Forms.Button
    Friend WithEvents btnDeleteQualification As System.Windows.Forms.Button
    Friend WithEvents lblLocations As System.Windows.Forms.Label
    Friend WithEvents lbLocations As System.Windows.Forms.ListBox
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnAddLocation As System.Windows.Forms.Button
    Friend WithEvents btnDeleteLocation As System.Windows.Forms.Button
    Friend WithEvents btnBackUp As System.Windows.Forms.Button
    Friend WithEvents btnUpdateDates As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
