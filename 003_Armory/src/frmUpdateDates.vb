' Lists every asset returned by GetAllAssets(True) with its three inspection dates, and lets the
' user stamp the current time onto the monthly, quarterly or semi-annual date of the selected
' asset. Loading fills the list view and tags each row with its AssetRecord. Selecting a row
' copies that record's dates into three pickers and enables each button only when its date is not
' today. A button click saves the old value, writes Now into the picker and the record, inserts an
' inspection log entry, then saves the asset, restoring the old values if the save fails and
' reloading the list if it succeeds.
Imports RenleTro.Logger
Public Class frmUpdateDates

    ''' <summary>
    ''' Filled by each LoadAssets call; every list row's Tag refers to one of these records.
    ''' </summary>
    Private AllAssets As List(Of AssetRecord)
    ''' <summary>
    ''' Set only when a row is selected; the button handlers and CreateInsertInspectionLog read it,
    ''' so they need a selection first.
    ''' </summary>
    Private CurrentAss As AssetRecord
    ''' <summary>
    ''' This private field hides the module-level Globals.SysMgr, so the form uses only the manager
    ''' passed to its constructor.
    ''' </summary>
    Private SysMgr As SystemManager
    Private InspectionDate1Changed As Boolean = False
    Private InspectionDate2Changed As Boolean = False
    Private InspectionDate3Changed As Boolean = False
    ''' <summary>
    ''' These hold the picker values from before a click, so the record and picker can be restored
    ''' when UpdateAsset returns False.
    ''' </summary>
    Private InspectionDate1Old As DateTime
    Private InspectionDate2Old As DateTime
    Private InspectionDate3Old As DateTime
    ''' <summary>
    ''' Stays 0 unless SecUserId is set, and is written as InspectedById on each log entry.
    ''' </summary>
    Private mSecUserId As Integer = 0


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' The parameterless constructor leaves SysMgr as Nothing, so LoadAssets then fails inside its
    ''' Try and only shows the exception message.
    ''' </summary>
    Public Sub New(ByVal SysMys As SystemManager)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SysMgr = SysMys
    End Sub

    Public Property SecUserId() As Integer

        Get
            Return mSecUserId
        End Get
        Set(ByVal value As Integer)
            mSecUserId = value
        End Set
    End Property
    Private Sub frmUpdateDates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadAssets()

    End Sub
    Private Sub LoadAssets()
        Dim itm As ListViewItem = Nothing
        Dim strDummy As String() = Nothing
        Try
            lvAssets.Items.Clear()
            AllAssets = SysMgr.DBMgr.GetAllAssets(True)

            For Each ass As AssetRecord In AllAssets
                ' Column order is type, serial number, shift, then the monthly, quarterly and
                ' semi-annual dates as short date strings.
                strDummy = {ass.Type, ass.SerialNumber, ass.Shift, ass.InspectionDate1.ToShortDateString, ass.InspectionDate2.ToShortDateString, ass.InspectionDate3.ToShortDateString}
                itm = New ListViewItem(strDummy)
                itm.Tag = ass
                lvAssets.Items.Add(itm)
                itm = Nothing
            Next

            ' Selecting the first row raises SelectedIndexChanged, which fills the pickers and
            ' CurrentAss straight after loading.
            If (lvAssets.Items.Count > 0) Then lvAssets.Items(0).Selected = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub lvAssets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAssets.SelectedIndexChanged
        Try
            If (Not lvAssets.SelectedItems Is Nothing AndAlso lvAssets.SelectedItems.Count > 0) Then
                CurrentAss = CType(lvAssets.SelectedItems(0).Tag, AssetRecord)

                dtpInspectionDte1.Value = CurrentAss.InspectionDate1
                dtpInspectionDte2.Value = CurrentAss.InspectionDate2
                dtpInspectionDte3.Value = CurrentAss.InspectionDate3

                btnInspectionDte1.Enabled = False
                btnInspectionDte2.Enabled = False
                btnInspectionDte3.Enabled = False

                ' Comparing short date strings ignores the time of day: a stored value of 08:00
                ' today and Now at 17:00 give the same string, so the button stays disabled.
                If dtpInspectionDte1.Value.ToShortDateString <> Now.ToShortDateString Then
                    btnInspectionDte1.Enabled = True
                End If
                If dtpInspectionDte2.Value.ToShortDateString <> Now.ToShortDateString Then
                    btnInspectionDte2.Enabled = True
                End If
                If dtpInspectionDte3.Value.ToShortDateString <> Now.ToShortDateString Then
                    btnInspectionDte3.Enabled = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub btnInspectionDte1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInspectionDte1.Click
        Try
            InspectionDate1Old = dtpInspectionDte1.Value
            dtpInspectionDte1.Value = Now
            InspectionDate1Changed = True
            CurrentAss.InspectionDate1 = dtpInspectionDte1.Value
            ' The log entry is inserted before the asset is saved and reads its date from
            ' dtpInspectionDte1, which already holds Now; the button is disabled only if the
            ' insert reports success.
            If CreateInsertInspectionLog("MONTHLY") Then btnInspectionDte1.Enabled = False
            If Not SysMgr.DBMgr.UpdateAsset(CurrentAss) Then
                CurrentAss.InspectionDate1 = InspectionDate1Old
                dtpInspectionDte1.Value = InspectionDate1Old
                btnInspectionDte1.Enabled = True
                MsgBox("The Monthly Inspection Date was not updated properly")
                Exit Sub
            Else
                ' Reloading rebuilds every row and reselects the first one, so CurrentAss becomes
                ' the first listed asset rather than the one just edited.
                LoadAssets()

            End If
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error in form Update Dates btnInspectionDte1_Click {0}", ex.Message)
            MsgBox("An Error occured while setting the Monthly Inspection Date.", MsgBoxStyle.Exclamation, Me.Text + " - Error")

        End Try
    End Sub

    Private Sub btnInspectionDte2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInspectionDte2.Click
        Try
            InspectionDate2Old = dtpInspectionDte2.Value
            dtpInspectionDte2.Value = Now
            CurrentAss.InspectionDate2 = dtpInspectionDte2.Value
            InspectionDate2Changed = True
            If CreateInsertInspectionLog("QUARTERLY") Then btnInspectionDte2.Enabled = False

            If Not SysMgr.DBMgr.UpdateAsset(CurrentAss) Then
                CurrentAss.InspectionDate2 = InspectionDate2Old
                dtpInspectionDte2.Value = InspectionDate2Old
                btnInspectionDte2.Enabled = True
                MsgBox("Quarterly Inspection Date was not updated")
                Exit Sub
            Else : LoadAssets()
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error in form Update Dates btnInspectionDte2_Click {0}", ex.Message)
            MsgBox("An Error occured while setting the Quarterly Inspection Date.", MsgBoxStyle.Exclamation, Me.Text + " - Error")
        End Try

    End Sub

    Private Sub btnInspectionDte3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInspectionDte3.Click
        Try
            ' The semi-annual button stamps both the quarterly and the semi-annual dates, so both
            ' old values are saved and both are restored if the save fails.
            InspectionDate2Old = dtpInspectionDte2.Value
            InspectionDate3Old = dtpInspectionDte3.Value

            dtpInspectionDte2.Value = Now
            ' Copying from the quarterly picker gives both dates the same instant instead of two
            ' separate reads of Now.
            dtpInspectionDte3.Value = dtpInspectionDte2.Value
            CurrentAss.InspectionDate2 = dtpInspectionDte2.Value
            CurrentAss.InspectionDate3 = dtpInspectionDte3.Value
            InspectionDate2Changed = True
            InspectionDate3Changed = True
            ' Two log entries are written, first QUARTERLY and then SEMIANNUAL, and each button is
            ' disabled only by its own successful insert.
            If CreateInsertInspectionLog("QUARTERLY") Then btnInspectionDte2.Enabled = False
            If CreateInsertInspectionLog("SEMIANNUAL") Then btnInspectionDte3.Enabled = False
            If Not SysMgr.DBMgr.UpdateAsset(CurrentAss) Then
                CurrentAss.InspectionDate2 = InspectionDate2Old
                CurrentAss.InspectionDate3 = InspectionDate3Old
                dtpInspectionDte2.Value = InspectionDate2Old
                dtpInspectionDte3.Value = InspectionDate3Old
                btnInspectionDte2.Enabled = True
                btnInspectionDte3.Enabled = True
                MsgBox("Quarterly & Semi-Annual Inspection Date was not updated")
                Exit Sub
            Else
                LoadAssets()

            End If
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error in form Update Dates btnInspectionDte3_Click {0}", ex.Message)
            MsgBox("An Error occured while setting the Semi-Annual Inspection Date.", MsgBoxStyle.Exclamation, Me.Text + " - Error")
        End Try

    End Sub
    ''' <summary>
    ''' Builds a log entry from CurrentAss's serial number and TagID and the current user, and
    ''' returns the result of InsertAssetInspectionLog, or False after logging and showing a message
    ''' if anything throws.
    ''' </summary>
    Public Function CreateInsertInspectionLog(ByVal pInspectionType As String) As Boolean
        Dim Result As Boolean = False
        Try
            Dim AssetInspectionLogEntry As New AssetInspectionLog

            AssetInspectionLogEntry.SerialNumber = CurrentAss.SerialNumber
            AssetInspectionLogEntry.TagID = CurrentAss.TagID
            AssetInspectionLogEntry.InspectionType = pInspectionType
            ' The inspection type chooses which picker supplies the date: "QUARTERLY" reads picker
            ' 2, "SEMIANNUAL" reads picker 3, and any other text, such as "MONTHLY", reads picker
            ' 1.
            Select Case pInspectionType
                Case "QUARTERLY"
                    AssetInspectionLogEntry.InspectionDate = dtpInspectionDte2.Value
                Case "SEMIANNUAL"
                    AssetInspectionLogEntry.InspectionDate = dtpInspectionDte3.Value
                Case Else
                    AssetInspectionLogEntry.InspectionDate = dtpInspectionDte1.Value
            End Select
            AssetInspectionLogEntry.InspectedById = mSecUserId
            ' TimeStamp comes from a separate read of Now, so it can differ slightly from the
            ' InspectionDate the caller just set.
            AssetInspectionLogEntry.TimeStamp = Now
            Result = SysMgr.DBMgr.InsertAssetInspectionLog(AssetInspectionLogEntry)
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "CreateInsertInspectionLog {0}", ex.Message)
            MsgBox("An Error occured while creating the Asset Inspection Log Entry.", MsgBoxStyle.Exclamation, Me.Text + " - Error")
        End Try

        Return Result
    End Function
End Class
