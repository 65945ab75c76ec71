Imports NapexCommon
Imports RenleTro
Imports RenleTro.RFID.TagSys.L400

''' <summary>
''' Inventory: while the reader scans, every asset whose tag is read is listed once. Save writes one
''' InventoryMaster row (the signed-in user and the location) and one InventoryDetail row per asset
''' listed. The reader is set up as frmCheckInOut sets it up.
''' </summary>
Public Class frmInventory

    ''' <summary>
    ''' Only one of these two fields is set, chosen by the ReaderType setting in StartUpSystem.
    ''' FormClosing shuts down whichever one is not Nothing.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing

    Private Sub frmInventory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' If loading the locations throws, StartUpSystem and both AddHandler calls are
            ' skipped. The form then opens without a reader and without tag handling.
            cboLocation.Items.AddRange(SysMgr.DBMgr.GetAllLocations.ToArray)
            ' StartUpSystem catches its own exceptions, so a reader failure there still lets the
            ' handlers below be attached.
            Call StartUpSystem()

            ' SysMgr outlives this form, so these handlers are removed in FormClosing.
            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            ' TagData and TagRead both lead to HandleTagRead, so a tag is listed whichever event
            ' carries it.
            AddHandler SysMgr.TagData, AddressOf sysmgr_HandleTagData
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub StartUpSystem()
        Try
            ' Any ReaderType setting other than "L400" means S002.
            If My.Settings.ReaderType = "L400" Then
                SysMgr.Reader_Type = SystemManager.ReaderType.L400
            Else
                SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End If

            If SysMgr.Reader_Type = SystemManager.ReaderType.L400 Then
                ' There is one pattern per antenna channel: i = 0 gives channel masks of 1, and i
                ' = 1 gives masks of 2.
                Dim aMux(1) As RFID.TagSys.L400.MuxPattern
                For i As Integer = 0 To 1
                    aMux(i) = New RFID.TagSys.L400.MuxPattern
                    aMux(i).RFTagType = RFID.TagSys.L400.TagType.All_ISO15693_Tag_Types
                    aMux(i).EmitChannelMask = 1 << i
                    aMux(i).RcvChannelMask = 1 << i
                    aMux(i).PhaseShiftMask = 0
                    ' Channel 1 gets the check-out window antenna power, and channel 0 gets the
                    ' inventory antenna power.
                    If i = 1 Then
                        aMux(i).OutPutPower_mW = My.Settings.CheckOutWindowAntennaPower
                    Else
                        aMux(i).OutPutPower_mW = My.Settings.InventoryAntennaPower
                    End If
                    aMux(i).MaxTime_ms = 200
                    aMux(i).MaxRounds = 5
                Next

                mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, aMux)
                mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                ' The handler is attached before Start, so status changes raised from the start
                ' onward reach the label.
                AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                mL400Ctrl.Start()
                SysMgr.L400Ctrl = mL400Ctrl
            Else
                mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                mS002Ctrl.Start()
                SysMgr.S002Ctrl = mS002Ctrl
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub frmInventory_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Stop scanning, turn RF off, detach the read handlers, then shut the controller down.
            RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            RemoveHandler SysMgr.TagData, AddressOf sysmgr_HandleTagData
            ' The field is set to Nothing after shutdown, so a repeated FormClosing skips this
            ' block.
            If mL400Ctrl IsNot Nothing Then
                mL400Ctrl.AutoScanning = False
                mL400Ctrl.L400Comm.TurnRFOff()
                RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                mL400Ctrl.Shutdown()
                mL400Ctrl = Nothing
            End If
            If mS002Ctrl IsNot Nothing Then
                mS002Ctrl.AutoScanning = False
                mS002Ctrl.S002Comm.TurnRFOff()
                RemoveHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                mS002Ctrl.Shutdown()
                mS002Ctrl = Nothing
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        ' Reads arrive off the UI thread and are queued to it in order.
        If Me.InvokeRequired Then
            ' BeginInvoke returns without waiting. The queued call comes back into this method on
            ' the UI thread, where InvokeRequired is False.
            Me.BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
        Else
            HandleTagRead(TagID)
        End If
    End Sub

    Private Sub sysmgr_HandleTagData(ByVal TagID As ULong, ByVal UserMem() As Byte)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New SystemManager.TagReadDataDelegate(AddressOf sysmgr_HandleTagData), New Object() {TagID, UserMem})
        Else
            ' Only TagID is passed on; the user memory bytes are not shown.
            HandleTagRead(TagID)
        End If
    End Sub

    ''' <summary>
    ''' Tags are looked up by their 16-digit upper-case hex form, as frmCheckInOut does. A tag
    ''' already listed, or one that is no asset (a badge), is passed over.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong)
        ' The ID is zero-padded: for example, TagID 255 becomes "00000000000000FF".
        Dim strTagID As String = TagID.ToString("X16")
        Try
            For Each itm As ListViewItem In lvAssets.Items
                ' Column 2 holds the tag ID, so each read costs one pass over the list.
                If itm.SubItems(2).Text = strTagID Then Return
            Next
            ' A tag that is not an asset is not remembered, so it is looked up again on every
            ' later read.
            Dim ass As AssetRecord = SysMgr.DBMgr.GetAssetByTagID(strTagID)
            If ass IsNot Nothing Then
                lvAssets.Items.Add(New ListViewItem(New String() {ass.Type, ass.SerialNumber, strTagID}))
                lblCount.Text = lvAssets.Items.Count.ToString & " assets read"
            End If
        Catch ex As Exception
            ' Errors go to the log instead of a message box, so repeated reads do not each open a
            ' dialog.
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Error, "Error in frmInventory.HandleTagRead:  {0}", Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
        Else
            lblReaderStatus.Text = Status.ToString
        End If
    End Sub

    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
        Else
            lblReaderStatus.Text = Status.ToString
        End If
    End Sub

    Private Sub btnStartReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartReader.Click
        Try
            SysMgr.EnableRFIDReader()
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The reader is stopped before saving. If the save fails, the user must press Start
            ' again to resume scanning.
            SysMgr.DisableRFIDReader()
            ' This single ID keys the master row and every detail row.
            Dim InventoryID As String = SysMgr.EncodeInventoryID
            ' If InsertInventoryMaster returns False, the form stays open with no detail rows
            ' written and no message shown.
            If SysMgr.DBMgr.InsertInventoryMaster(InventoryID, UserSec.CurrentUser.UserID, cboLocation.Text) Then
                For Each itm As ListViewItem In lvAssets.Items
                    ' The results of these calls are not checked. One that throws stops the loop,
                    ' leaving the master row and the earlier detail rows in place, and the message
                    ' box reports the error.
                    SysMgr.DBMgr.InsertInventoryDetail(itm.SubItems(2).Text, InventoryID)
                Next
                ' OK tells the caller that the inventory was saved. Closing then runs FormClosing,
                ' which shuts the reader down.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Error saving inventory:  " & Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Closing runs FormClosing, which shuts the reader down without saving the list.
        Me.Close()
    End Sub
End Class
