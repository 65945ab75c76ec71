' Runs the desktop start-up menu: on load it picks a database, logs the user in and builds the
' shared SystemManager, and its buttons and links open the other dialogs. Load chooses between the
' main SQL Server connection and a local SQL Compact file when working disconnected, then builds
' the global UserSec from that choice and SysMgr after login, which the later handlers rely on.
' Handheld sync writes asset, employee and location files into DeskTopDirectory and copies them to
' the device over RAPI. It then pulls AssetUpdates.XML and INV_ files back, applies them to the
' database and moves applied files into a BackUp folder. HandHeldUpdateOK carries success across
' the sync steps.
Imports RenleTro

Public Class frmStartUp

    Private mAsyncManager As ActiveSyncManager1
    ''' <summary>
    ''' Created on first use in SynchHandheld_New and kept for the life of the form, so later syncs
    ''' and the other handheld helpers reuse the same RAPI connection.
    ''' </summary>
    Private HHDEV As OpenNETCF.Desktop.Communication.RAPI
    ''' <summary>
    ''' File names used both for the desktop copy in DeskTopDirectory and for the target under
    ''' HandHeldDirectory on the device.
    ''' </summary>
    Private AssetFileName As String = "AllAssets.XML"
    Private EmployeeFileName As String = "AllEmployees.XML"
    Private LocationFileName As String = "AllLocations.txt"
    ''' <summary>
    ''' Set True at the start of each handheld sync; any step that fails sets it False, and the
    ''' final message reads it.
    ''' </summary>
    Private HandHeldUpdateOK As Boolean = False

    ''' <summary>
    ''' The Using block disposes the dialog on every path; Close runs only when the dialog returns
    ''' OK.
    ''' </summary>
    Private Sub btnInventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInventory.Click
        Dim newInventory As New frmInventory
        Try
            Using newInventory
                If newInventory.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    newInventory.Close()
                End If
            End Using
        Catch ex As Exception
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Private Sub btnCheckOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckOut.Click
        Dim newCheckout As New frmCheckInOut
        Try
            Using newCheckout
                If newCheckout.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    newCheckout.Close()
                End If
            End Using
        Catch ex As Exception
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

    Private Sub btnInitialization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitialization.Click
        Dim frmTagAssociation As New frmTagAssociation
        Try
            Using frmTagAssociation
                ' The dialog gets the ID of the user logged in at start-up, so UserSec must
                ' already hold a current user.
                frmTagAssociation.SecUserId = UserSec.CurrentUser._ID
                If frmTagAssociation.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    frmTagAssociation.Close()
                End If
            End Using
        Catch ex As Exception
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Besides opening setup, rebuilds the database and login state when the new settings no longer
    ''' reach the main database.
    ''' </summary>
    Private Sub btnSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetup.Click
        Try
            Dim ss As New frmSetup
            Using ss
                ss.SecUserId = UserSec.CurrentUser._ID
                If ss.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' Only the main SQL Server string is tested; the mobile database is judged
                    ' present just by its file existing.
                    If Not DBConnectionGood(My.Settings.SQLConnectionString) Then
                        If Not IO.File.Exists(My.Settings.SQLCEFileLocation) Then
                            MsgBox("Can't connect to database")
                        Else
                            If MsgBox("Can't find main database, but mobile database found on local machine.  Would you like to work disonnected?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                WORKING_DISCONNECTED = True
                            End If
                        End If
                        ' WORKING_DISCONNECTED may also still be True from earlier, and then the
                        ' SQL Compact file is used even if the user just declined.
                        If WORKING_DISCONNECTED Then
                            UserSec = New UserSecurity("Data Source=" & My.Settings.SQLCEFileLocation & ";", NapexCommon.DataAccess.enumDBType.SQLCompact)
                        Else
                            UserSec = New UserSecurity(My.Settings.SQLConnectionString, NapexCommon.DataAccess.enumDBType.MSSQL)
                        End If
                        ' A new UserSecurity has no logged-in user, so the user logs in again
                        ' against the database just chosen.
                        Using newLogin As New frmLogin(UserSec)
                            newLogin.ShowDialog()
                        End Using
                    End If
                    ' SysMgr is replaced after every OK from setup, whether or not the connection
                    ' check failed.
                    SysMgr = New SystemManager
                End If
            End Using
            ' Base stations hide the mobile-sync and work-disconnected buttons; other machines
            ' show them.
            If My.Settings.IsBaseStation Then
                btnSyncRemoteData.Visible = False
                btnWorkDisconnected.Visible = False
            Else
                btnSyncRemoteData.Visible = True
                btnWorkDisconnected.Visible = True
            End If

        Catch ex As Exception
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other handlers, only ex.Message is shown, not the full message with inner
    ''' exceptions.
    ''' </summary>
    Private Sub btnReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReports.Click
        Try
            Using r As New frmDXReports
                r.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Also called directly by btnWorkDisconnected_Click with Nothing arguments, so every step here
    ''' must tolerate running a second time.
    ''' </summary>
    Private Sub frmStartUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim UserVerified As Boolean = False
        Try
            ' Cleared first, so running again (Work Disconnected) lists each table once.
            DBTables.Clear()
            ' Fills the global DBTables list of table names; its consumers lie outside this form.
            DBTables.Add("AssetQualXRef")
            DBTables.Add("Assets")
            DBTables.Add("AssetTypes")
            DBTables.Add("EmployeeQualXRef")
            DBTables.Add("Employees")
            DBTables.Add("InventoryDetail")
            DBTables.Add("InventoryMaster")
            DBTables.Add("Locations")
            DBTables.Add("Qualifications")
            DBTables.Add("TagAssociation")
            DBTables.Add("Users")
            DBTables.Add("ActionLog")


            Try
                ' Upgrade copies user settings from an earlier install once; the SettingsUpgraded
                ' flag is saved so it is not repeated, and any error is ignored.
                If Not My.Settings.SettingsUpgraded Then
                    My.Settings.Upgrade()
                    My.Settings.SettingsUpgraded = True
                    My.Settings.Save()
                End If
            Catch ex As Exception
                Application.DoEvents()
            End Try


            'Add these two logger
            Logger.AppLogger.Clear()
            ' Like DBTables, the logger list is cleared first so a second run does not log every
            ' message twice.
            Logger.AppLogger.Add(New Logger.FileLogger(Logger.LogLevel.Debug))
            Logger.AppLogger.Add(New Logger.DebugLogger(Logger.LogLevel.Debug))
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Debug, "Starting: {0} v{1}", _
            My.Application.Info.Title, _
            My.Application.Info.Version)


            'If the setup is never run once, the connection string part of the config
            'file will be empty.  
            If My.Settings.SQLConnectionString = "" AndAlso My.Settings.DBName = "" Then
                'Setup is run once to assign a connection string
                Using newSetup As New frmSetup
                    ' This setup run happens only when both the connection string and the database
                    ' name are empty, that is, on first use.
                    newSetup.ShowDialog()
                End Using


            End If

            ' When the main database is unreachable: with no local SQL Compact file setup opens;
            ' with one, the user chooses between working disconnected and setup.
            If Not DBConnectionGood(My.Settings.SQLConnectionString) Then
                If Not IO.File.Exists(My.Settings.SQLCEFileLocation) Then
                    MsgBox("Can't connect to database - Going into Setup")
                    Using newsetup As New frmSetup
                        newsetup.ShowDialog()
                    End Using
                Else
                    If MsgBox("Can't find main database, but mobile database found on local machine.  Would you like to work disonnected?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        WORKING_DISCONNECTED = True
                    Else
                        Using newsetup As New frmSetup
                            newsetup.ShowDialog()
                        End Using
                    End If
                End If
            End If

            ' The SQL Compact connection string is built from the file path alone, so a path of
            ' C:\x.sdf becomes Data Source=C:\x.sdf;.
            If WORKING_DISCONNECTED Then
                UserSec = New UserSecurity("Data Source=" & My.Settings.SQLCEFileLocation & ";", NapexCommon.DataAccess.enumDBType.SQLCompact)
            Else
                UserSec = New UserSecurity(My.Settings.SQLConnectionString, NapexCommon.DataAccess.enumDBType.MSSQL)
            End If

            Try
                ' An empty user table gets one administrator so the first login is possible; if
                ' saving fails the error is swallowed and login goes on.
                If UserSec.UserCount = 0 Then
                    Dim AdminUser As New User("Admin", "12345678")
                    AdminUser.IsAdmin = True
                    AdminUser.FirstName = "Admin"
                    AdminUser.LastName = "Nimda"
                    UserSec.SaveUser(AdminUser)
                End If
            Catch ex As Exception
                'We were unable to create a user (server not connected?)
            End Try

            If My.Settings.IsBaseStation Then
                btnSyncRemoteData.Visible = False
                btnWorkDisconnected.Visible = False
            Else
                btnSyncRemoteData.Visible = True
                btnWorkDisconnected.Visible = True
            End If

            'Now we can login the user and get UserID
            Using newLogin As New frmLogin(UserSec)
                ' The login dialog sets UserSec.CurrentUser and its LoggedIn or PassWordExpired
                ' state, which the checks below read.
                newLogin.ShowDialog()
            End Using

            ' Each failure branch below ends the process with End, so code after this block runs
            ' only for a logged-in user or a completed password change.
            If Not IsNothing(UserSec) Then
                If Not IsNothing(UserSec.CurrentUser) Then
                    'Check for password expiration
                    If UserSec.CurrentUser.LoggedIn Then
                        'User is logged in - go ahead
                    ElseIf UserSec.CurrentUser.PassWordExpired Then
                        MsgBox("Password has expired.  Please click 'OK' to enter new password", , "Expired Password")
                        ' The new password is entered twice in two separate dialogs and both
                        ' entries must match exactly.
                        Dim pwent As New frmPWEntry("Enter New Password")
                        pwent.ShowDialog()
                        Dim pw1 As String = pwent.PW
                        pwent = New frmPWEntry("Re-Enter Password")
                        pwent.ShowDialog()
                        Dim pw2 As String = pwent.PW
                        ' A mismatch ends the application instead of asking again, so the user
                        ' must restart to retry.
                        If Not pw1 = pw2 Then
                            MsgBox("The passwords entered are not the same.  Please try again")
                            End
                        End If
                        ' pwent now holds the second entry, which equals pw1 at this point.
                        UserSec.CurrentUser.Password = pwent.PW
                        ' If the update fails the process ends, leaving the expired password in
                        ' place.
                        If UserSec.UpdateUser(UserSec.CurrentUser) Then
                            'go onward
                        Else
                            MsgBox("Couldn't update password.  Please try again")
                            End
                        End If
                        'At this point - the user was forced to put in a new password'

                    Else
                        ' UserSec.Status supplies the reason text when the login neither succeeded
                        ' nor hit an expired password.
                        MsgBox("Couldn't verify user credentials.  " & vbCrLf & UserSec.Status)
                        End
                    End If
                Else
                    MsgBox("Couldn't verify user credentials.  Closing now")
                    End
                End If
            Else
                MsgBox("Couldn't verify user credentials.  Closing now")
                End
            End If
            ' After this point an exception only shows a message; before it, the catch below ends
            ' the application.
            UserVerified = True

            'Now Let's setup the System Manager Object
            SysMgr = New SystemManager()

            ' The label tells the user which database is in use: yellow on dark blue for the local
            ' file, black on white for the main database.
            If WORKING_DISCONNECTED Then
                Me.lblConnectionStatus.Visible = True
                Me.lblConnectionStatus.BackColor = Color.DarkBlue
                Me.lblConnectionStatus.ForeColor = Color.Yellow
                Me.lblConnectionStatus.Text = "WORKING DISCONNECTED"
            Else
                Me.lblConnectionStatus.Visible = True
                Me.lblConnectionStatus.BackColor = Color.White
                Me.lblConnectionStatus.ForeColor = Color.Black
                Me.lblConnectionStatus.Text = "CONNECTED"

                ' Offered only when connected to the main database, since that is the target of
                ' the transfer.
                If SysMgr.DBMgr.MobileRecordsToTransfer Then
                    If MsgBox("There are records that need to be transferred from the mobile database to the main database.  Would you like to do that now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        SysMgr.DBMgr.SyncMobileToMainDB()
                    End If
                End If

            End If

        Catch ex As Exception
            ' Errors before user verification end the process, so the menu is never usable without
            ' a verified user.
            MsgBox("Error starting up forms:  " & NapexCommon.Utilities.getFullErrorMessage(ex))
            If Not UserVerified Then
                End
            End If
        End Try
    End Sub

    'Returns True if able to connect to the database, False if not
    Private Function DBConnectionGood(ByVal ConnString As String) As Boolean
        ' Opens and at once closes a SqlConnection; any error, including a malformed or empty
        ' string, gives False.
        Try
            Try
                Using newConn As New SqlClient.SqlConnection
                    newConn.ConnectionString = ConnString
                    newConn.Open()
                    newConn.Close()
                End Using
                Return True
            Catch ex1 As SqlClient.SqlException
                Return False
            Catch ex2 As Exception
                Return False
            End Try
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Both phases run even when the send phase fails, so files already on the handheld are still
    ''' pulled back.
    ''' </summary>
    Private Sub btnSynchHandHeld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSynchHandHeld.Click
        HandHeldUpdateOK = True
        ' Only administrators may sync, and the check also covers a missing current user.
        If UserSec.CurrentUser IsNot Nothing AndAlso UserSec.CurrentUser.IsAdmin Then
            Me.SynchHandheld_New()
            Me.UpdateFromHandheld()
            If HandHeldUpdateOK Then
                MsgBox("Synchronization with handheld is complete")
            Else
                MsgBox("Error synchronizing handheld.")
            End If
        Else
            MsgBox("You must be an administrator to sync Handheld")
        End If
    End Sub
    ''' <summary>
    ''' Builds all three export files first and stops at the first one that returns the ERROR
    ''' sentinel, so the device receives either the full set or nothing.
    ''' </summary>
    Private Sub SynchHandheld_New()
        Dim AssetFileLocation As String = ""
        Dim EmployeeFileLocation As String = ""
        Dim LocationFileLocation As String = ""

        Try

            ' Targets on the device keep the same file names as the desktop copies.
            Dim destinationAssetFile As String = IO.Path.Combine(HandHeldDirectory, AssetFileName)
            Dim destinationEmployeeFile As String = IO.Path.Combine(HandHeldDirectory, EmployeeFileName)
            Dim destinationLocationFile As String = IO.Path.Combine(HandHeldDirectory, LocationFileName)

            ' Each Create function returns the written desktop path, or ERROR when writing failed
            ' or the file cannot be found afterwards.
            AssetFileLocation = CreateAssetFile()
            If AssetFileLocation = "ERROR" Then
                HandHeldUpdateOK = False
                Exit Sub
            End If

            EmployeeFileLocation = CreateEmployeeFile()
            If EmployeeFileLocation = "ERROR" Then
                HandHeldUpdateOK = False
                Exit Sub
            End If

            LocationFileLocation = CreateLocationFile()
            If LocationFileLocation = "ERROR" Then
                HandHeldUpdateOK = False
                Exit Sub
            End If

            ' Created lazily and kept in the field, so a connection made here is reused by
            ' UpdateFromHandheld and the helpers.
            If HHDEV Is Nothing Then
                HHDEV = New OpenNETCF.Desktop.Communication.RAPI
            End If

            ' DevicePresent is checked before connecting; with no device nothing is copied and the
            ' sync is marked as failed.
            If HHDEV.DevicePresent Then
                If Not HHDEV.Connected Then
                    HHDEV.Connect()
                End If
                ' Each copy reports its own failure through HandHeldUpdateOK, so one failed copy
                ' does not stop the other two.
                SendToHandheldDevice(AssetFileLocation, destinationAssetFile)
                SendToHandheldDevice(EmployeeFileLocation, destinationEmployeeFile)
                SendToHandheldDevice(LocationFileLocation, destinationLocationFile)
            Else
                MsgBox("Device is not present.  Please connect device and try again")
                HandHeldUpdateOK = False
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("An Error occured in frmStartUp.SynchHandheld_New.")
            HandHeldUpdateOK = False
        End Try

    End Sub

    ''' <summary>
    ''' Pulls files from the device into DeskTopDirectory, applies asset inspection updates, then
    ''' applies every INV_ file found on the desktop.
    ''' </summary>
    Private Sub UpdateFromHandheld()
        'Here is where we'll collect all of the 
        Try
            ' HHDEV is set in SynchHandheld_New; if that returned before creating it, this access
            ' throws and the handler below clears HandHeldUpdateOK.
            If HHDEV.DevicePresent Then
                If Not HHDEV.Connected Then
                    HHDEV.Connect()
                End If

                'The Loop for inventory files needs to be here first because the AssetUpdates file gets deleted...  
                'so the assets are available to join to
                Dim AssetUpdateFile As String
                ' ListHHFiles returns only .xml names, so only .xml INV_ files are pulled; if it
                ' returns Nothing the loop throws into the handler below.
                Dim lst As List(Of String) = ListHHFiles()
                For Each f As String In lst
                    If f.ToUpper = "ASSETUPDATES.XML" Then
                        If CopyFileToDesktop(f) <> "" Then
                            DeleteFileFromHandHeld(f)
                        End If
                    End If
                    ' INV_ files are matched by prefix in any letter case; each is removed from
                    ' the device after being copied.
                    If f.ToUpper.StartsWith("INV_") Then
                        If CopyFileToDesktop(f) <> "" Then
                            DeleteFileFromHandHeld(f)
                        End If
                    End If
                Next

                'First, look for asset information to be updated
                AssetUpdateFile = IO.Path.Combine(DeskTopDirectory, "AssetUpdates.XML")
                ' A missing update file is not an error; it only means the handheld sent no
                ' inspection changes.
                If IO.File.Exists(AssetUpdateFile) Then
                    If LoadAssetUpdates(AssetUpdateFile) Then
                        'Asset update Information was successfuly added
                        If Not IO.Directory.Exists(DeskTopDirectory & "\BackUp") Then
                            IO.Directory.CreateDirectory(DeskTopDirectory & "\BackUp")
                        End If
                        ' The path joins DeskTopDirectory directly with BackUp\, relying on the
                        ' trailing backslash SendToFile adds to DeskTopDirectory; the timestamp
                        ' keeps each backup name distinct.
                        IO.File.Move(AssetUpdateFile, DeskTopDirectory & "BackUp\AssetUPdates_" & Format(Now, "yyyyMMddHHmmssfff") & ".XML")
                    Else
                        HandHeldUpdateOK = False
                    End If
                End If

                'Now let's put in the inventory files
            Else
                MsgBox("Device is not present.  Please connect device and try again")
                HandHeldUpdateOK = False
            End If
        Catch ex As Exception
            MsgBox("Error while getting files from the handheld device:  " & ex.Message)
            HandHeldUpdateOK = False
        End Try

        ' Runs whether or not the device step succeeded, and picks up any INV_ files left in the
        ' desktop folder by earlier syncs.
        Try
            ' Matches the desktop folder for names starting INV_ with any extension.
            Dim InvFiles() As String = IO.Directory.GetFiles(DeskTopDirectory, "INV_*.*")
            If InvFiles.Length > 0 Then
                For Each f As String In InvFiles

                    ' Only files applied without error are moved to BackUp, so a failed file stays
                    ' in place and is tried again on the next sync.
                    If InsertInventory(f) Then
                        If Not IO.Directory.Exists(DeskTopDirectory & "\BackUp") Then
                            IO.Directory.CreateDirectory(DeskTopDirectory & "\BackUp")
                        End If
                        IO.File.Move(f, DeskTopDirectory & "\BackUp\" & IO.Path.GetFileName(f))
                    Else
                        MsgBox("Error Inserting Handheld Inventory Files.")
                        HandHeldUpdateOK = False
                    End If

                Next
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.Error, "Error in frmStartUp.UpdateFromHandheld (Update INV files):  Error= {0}", ex.ToString)
            HandHeldUpdateOK = False
        End Try


    End Sub

    ''' <summary>
    ''' Ensures the handheld directory exists, then overwrites the target file on the device.
    ''' </summary>
    Private Sub SendToHandheldDevice(ByVal FromFile As String, ByVal ToFile As String)
        If HHDEV.DevicePresent Then
            If Not HHDEV.Connected Then
                HHDEV.Connect()
            End If
            Try
                ' Called for every file, so the directory is created on the first copy and the
                ' error for an existing directory is ignored afterwards.
                HHDEV.CreateDeviceDirectory(HandHeldDirectory)
            Catch ex As Exception
                'this probably just means that the directory already exists on the device.
            End Try
            Try
                ' The third argument allows overwriting, so each sync replaces the previous copy
                ' on the device.
                HHDEV.CopyFileToDevice(FromFile, ToFile, True)
            Catch ex As Exception
                Logger.AppLogger.LogMsg(Logger.LogLevel.Error, "Error in frmStartUp.SendToHandheldDevice:  {0}", ex.ToString)
                MsgBox("Error copying " & FromFile & " to Handheld.", MsgBoxStyle.Exclamation, "Handheld Sync Error")
                HandHeldUpdateOK = False
            End Try
        Else
            ' Here a missing device only shows a message; HandHeldUpdateOK is left as it is.
            MsgBox("Device is not present.  Please connect device and try again")
        End If

    End Sub

    ''' <summary>
    ''' Writes every asset as one Asset element under an Assets root and returns the desktop path,
    ''' or ERROR.
    ''' </summary>
    Private Function CreateAssetFile() As String
        Dim retval As String = "ERROR"
        ' The query runs outside the Try, so a database error goes to the caller's handler rather
        ' than this function's message.
        Dim list As List(Of AssetRecord) = SysMgr.DBMgr.GetAllAssets(True)
        Dim doc As Xml.XmlDocument

        Try
            ' The document comes from a shared helper; the Assets root is appended after all asset
            ' elements are built.
            doc = NapexCommon.Utilities.setupXMLDocument

            Dim AssetListElement As Xml.XmlElement = doc.CreateElement("Assets")
            ' Each Asset element gets the same ten child elements in a fixed order, one per record
            ' field.
            For Each a As AssetRecord In list
                Dim AssetElement As Xml.XmlElement = doc.CreateElement("Asset")

                'ADD ASSETID
                Dim SubElement As Xml.XmlElement = doc.CreateElement("ASSETID")
                SubElement.InnerText = a.AssetID.ToString
                AssetElement.AppendChild(SubElement)

                'ADD TAGID
                SubElement = doc.CreateElement("TagID")
                SubElement.InnerText = a.TagID.ToString
                AssetElement.AppendChild(SubElement)

                'ADD ASSET TYPE
                SubElement = doc.CreateElement("AssetType")
                SubElement.InnerText = a.Type
                AssetElement.AppendChild(SubElement)

                'ADD ASSET DESCRIPTION
                SubElement = doc.CreateElement("Description")
                SubElement.InnerText = a.Description
                AssetElement.AppendChild(SubElement)

                'ADD ASSET SERIAL NUMBER
                SubElement = doc.CreateElement("SerialNumber")
                SubElement.InnerText = a.SerialNumber
                AssetElement.AppendChild(SubElement)

                'ADD ASSET DISPOSITION
                SubElement = doc.CreateElement("Disposition")
                SubElement.InnerText = a.Disposition
                AssetElement.AppendChild(SubElement)

                'ADD ASSET MONTHLY INSPECTION
                SubElement = doc.CreateElement("MonthlyInspection")
                ' Inspection dates are written with ToShortDateString, so their format follows the
                ' desktop's culture.
                SubElement.InnerText = a.InspectionDate1.ToShortDateString
                AssetElement.AppendChild(SubElement)

                'ADD ASSET QUARTERLY INSPECTION
                SubElement = doc.CreateElement("QuarterlyInspection")
                SubElement.InnerText = a.InspectionDate2.ToShortDateString
                AssetElement.AppendChild(SubElement)

                'ADD ASSET SEMI-ANNUAL INSPECTION
                SubElement = doc.CreateElement("SemiAnnuallInspection")
                SubElement.InnerText = a.InspectionDate3.ToShortDateString
                AssetElement.AppendChild(SubElement)

                'ADD ASSET Checked Out Location
                SubElement = doc.CreateElement("CheckedOutLocation")
                SubElement.InnerText = a.CheckedOutLocation
                AssetElement.AppendChild(SubElement)

                'Add Asset Shift
                SubElement = doc.CreateElement("Shift")
                SubElement.InnerText = a.Shift
                AssetElement.AppendChild(SubElement)


                AssetListElement.AppendChild(AssetElement)
            Next
            doc.AppendChild(AssetListElement)

            ' SendToFile returns Nothing when writing fails, and File.Exists on that gives False,
            ' so the sentinel is restored.
            retval = SendToFile(AssetFileName, doc.OuterXml, False)
            If Not IO.File.Exists(retval) Then
                retval = "ERROR"
            End If
        Catch ex As Exception
            MsgBox("Error while creating Asset XML File:  " & ex.Message)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Builds an Employees document where each employee carries its ID, name, tag and a nested list
    ''' of qualifications.
    ''' </summary>
    Private Function CreateEmployeeFile() As String
        Dim retval As String = "ERROR"
        Dim list As List(Of EmployeeRecord) = SysMgr.DBMgr.GetAllEmployees

        Try
            Dim doc As Xml.XmlDocument = NapexCommon.Utilities.setupXMLDocument

            'Create the Container Element
            Dim EmployeeListElement As Xml.XmlElement = doc.CreateElement("Employees")

            Dim EmployeeElement As Xml.XmlNode = Nothing
            Dim SubElement, SubElementContainer, SubSubElement, ExpiresSubElement, IDSubElement, DateQualified_Element As Xml.XmlElement

            For Each e As EmployeeRecord In list
                ' Qualifications are loaded with one database query per employee and stored on the
                ' record before it is written.
                e.Qualifications = SysMgr.DBMgr.GetAllEmployeeQualifications(e.DB_ID)
                EmployeeElement = doc.CreateElement("Employee")

                'ADD EMPLOYEEID
                SubElement = doc.CreateElement("EmployeeID")
                SubElement.InnerText = e.DB_ID.ToString
                EmployeeElement.AppendChild(SubElement)

                'ADD EMPLOYEE FULL NAME
                SubElement = doc.CreateElement("FullName")
                SubElement.InnerText = e.FullName
                EmployeeElement.AppendChild(SubElement)

                'ADD TagID
                SubElement = doc.CreateElement("TagID")
                SubElement.InnerText = e.TagID.ToString
                EmployeeElement.AppendChild(SubElement)

                'ADD EMPLOYEE QUALIFICATIONS
                SubElementContainer = doc.CreateElement("Qualifications")
                ' An employee without qualifications still gets an empty Qualifications element.
                If Not e.Qualifications Is Nothing Then
                    For Each q As UserQualification In e.Qualifications
                        SubSubElement = doc.CreateElement("Qual")
                        IDSubElement = doc.CreateElement("QualID")
                        IDSubElement.InnerText = q.QualID.ToString
                        SubSubElement.AppendChild(IDSubElement)
                        SubElement = doc.CreateElement("Description")
                        SubElement.InnerText = q.QualDescription
                        SubSubElement.AppendChild(SubElement)
                        ExpiresSubElement = doc.CreateElement("Expires")
                        ExpiresSubElement.InnerText = q.ExpirationDate.ToShortDateString
                        SubSubElement.AppendChild(ExpiresSubElement)

                        'Date Qualified element
                        DateQualified_Element = doc.CreateElement("DateQualified")
                        DateQualified_Element.InnerText = q.DateQualified.ToShortDateString
                        SubSubElement.AppendChild(DateQualified_Element)
                        SubElementContainer.AppendChild(SubSubElement)

                    Next
                End If
                EmployeeElement.AppendChild(SubElementContainer)

                If Not EmployeeElement Is Nothing Then
                    EmployeeListElement.AppendChild(EmployeeElement)
                End If

            Next
            doc.AppendChild(EmployeeListElement)

            ' Uses the two-argument overload, which overwrites like the other exports.
            retval = SendToFile(EmployeeFileName, doc.OuterXml)
            If Not IO.File.Exists(retval) Then
                retval = "ERROR"
            End If
        Catch ex As Exception
            MsgBox("Error while creating employee XML file:  " & ex.Message)
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' Writes one location per line, each ending in CR LF; the name matches the LocationFileName
    ''' field that SynchHandheld_New sends.
    ''' </summary>
    Private Function CreateLocationFile() As String
        Dim retval As String = "ERROR"
        Dim list As List(Of String) = SysMgr.DBMgr.GetAllLocations
        Dim OutputFileName As String = "AllLocations.txt"

        Try

            Dim s As String = ""
            ' An empty location list writes an empty file, which still exists and counts as
            ' success.
            For Each l As String In list
                s &= l & vbCrLf
            Next

            ' Overwrites, so the file always reflects the current location list only.
            retval = SendToFile(OutputFileName, s, False)
            If Not IO.File.Exists(retval) Then
                retval = "ERROR"
            End If
        Catch ex As Exception
            MsgBox("Error transferring location information")
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Returns the names of .xml files in HandHeldDirectory on the device, an empty list when there
    ''' are none, or Nothing when the device is absent or listing fails.
    ''' </summary>
    Public Function ListHHFiles() As List(Of String)
        Try
            If HHDEV.DevicePresent Then
                If (Not HHDEV.Connected) Then
                    HHDEV.Connect(True)
                End If
                Dim list As New List(Of String)
                ' The pattern is built by plain concatenation, so HandHeldDirectory must end in a
                ' path separator.
                Dim fList As OpenNETCF.Desktop.Communication.FileList = HHDEV.EnumFiles(HandHeldDirectory & "*.xml")

                'Here we need to add all the files from Handheld to DeskTop directory
                If IsNothing(fList) Then
                    ' EnumFiles returning Nothing is treated as no files rather than an error.
                    Return list
                End If
                For Each item As OpenNETCF.Desktop.Communication.FileInformation In fList
                    list.Add(item.FileName)
                Next
                Return list
            Else
                MsgBox("Device is not present.  Please connect device and try again")
                ' Callers that loop over the result will throw on this Nothing.
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Error listing files on hendheld:  " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies one file from HandHeldDirectory into DeskTopDirectory and returns the desktop path,
    ''' or ERROR when the file is not there afterwards.
    ''' </summary>
    Public Function CopyFileToDesktop(ByVal FileName As String) As String
        Dim retval As String = "ERROR"

        Try
            If HHDEV.DevicePresent Then
                If (Not HHDEV.Connected) Then
                    HHDEV.Connect(True)
                End If

                ' Despite the names, SourceFile is the desktop path being written and
                ' DestinationFile the file read from the handheld.
                Dim SourceFile As String = IO.Path.Combine(DeskTopDirectory, FileName)
                Dim DestinationFile As String = IO.Path.Combine(HandHeldDirectory, FileName)

                ' A file missing on the device is skipped without an error.
                If HHDEV.DeviceFileExists(DestinationFile) Then
                    HHDEV.CopyFileFromDevice(SourceFile, DestinationFile, True)
                End If

                ' Success depends only on the desktop file existing after the attempt.
                If IO.File.Exists(SourceFile) Then
                    retval = SourceFile
                End If
                Return retval
            Else
                MsgBox("Device is not present.  Please connect device and try again")
                Return "ERROR"
            End If

        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.Error, "Error in:  frmStartUp.CopyFileToDeskTop:  {0}", ex.ToString)
            ' The new exception wraps the caught exception's inner exception, and
            ' UpdateFromHandheld's handler reports it.
            Throw New Exception("Error copying file to the desktop", ex.InnerException)
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the file existed on the device and was deleted; a missing file,
    ''' missing device or error returns False.
    ''' </summary>
    Public Function DeleteFileFromHandHeld(ByVal FileName As String) As Boolean
        'This function deletes the file passed from the handheld
        Try
            If HHDEV.DevicePresent Then
                If (Not HHDEV.Connected) Then
                    HHDEV.Connect(True)
                End If

                Dim DestinationFile As String = IO.Path.Combine(HandHeldDirectory, FileName)

                ' When the file is absent control reaches End Function, which returns the Boolean
                ' default False.
                If HHDEV.DeviceFileExists(DestinationFile) Then
                    HHDEV.DeleteDeviceFile(DestinationFile)
                    Return True
                Else
                    'File not present - no work here to do.
                End If
            Else
                MsgBox("Device is not present.  Please connect device and try again")
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies one handheld inventory file: one InventoryMaster row for the file, then one
    ''' InventoryDetail row per asset in it.
    ''' </summary>
    Private Function InsertInventory(ByVal FileName As String) As Boolean

        ' The inventory ID is produced before the file is checked, and shared by the master row
        ' and all its detail rows.
        Dim InventoryID As String = SysMgr.EncodeInventoryID
        Dim AssetList As List(Of AssetRecord) = Nothing
        Dim DetailsInserted As Boolean = True

        'Get Employee Info
        Dim EmployeeInfo As String = ""
        Dim CheckInOut As String = ""

        Try
            If IO.File.Exists(FileName) Then
                ' The employee part comes from the name: for INV_E17_A.XML, Substring(4) gives
                ' E17_A.XML and the underscore at 3 yields E17; with no underscore after the
                ' prefix it stays empty.
                CheckInOut = IO.Path.GetFileName(FileName)
                CheckInOut = CheckInOut.Substring(4)
                Dim UnderScorePos As Integer = CheckInOut.IndexOf("_"c)
                If UnderScorePos > 0 Then
                    EmployeeInfo = CheckInOut.Substring(0, UnderScorePos)
                End If

                'First setup the Inventory Master and get page number
                Dim doc As New Xml.XmlDocument()
                doc.Load(FileName)
                AssetList = New List(Of AssetRecord)
                ' Assets are read from the second top-level node, so the file must have another
                ' node, such as a declaration, before the root.
                For Each n As Xml.XmlNode In doc.ChildNodes(1)
                    Dim a As New AssetRecord(n)
                    AssetList.Add(a)
                Next

            Else
                'This file doesn't exist - nothing to do here
                Return False
            End If

            ' Details are written only after the master row succeeds; a failed detail is logged
            ' and the loop goes on with the rest.
            If SysMgr.DBMgr.InsertInventoryMaster(InventoryID, EmployeeInfo, "") Then
                For Each a As AssetRecord In AssetList

                    'Here we'll put in the check for OOS
                    If a.OOS Then
                        ' Each asset marked out of service prompts the user; answering Yes clears
                        ' the flag and saves the asset before its detail row is inserted.
                        If MsgBox("There is an item being checked in that is marked as being 'Out Of Service'  (" & a.Type & " - " & a.SerialNumber & ").  Would you like to mark the unit as being back in service?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            a.OOS = False
                            SysMgr.DBMgr.UpdateAsset(a)
                        End If
                    End If

                    ' Assets are linked to the inventory by tag ID.
                    If Not SysMgr.DBMgr.InsertInventoryDetail(a.TagID, InventoryID) Then
                        Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Warning, "Error inserting inventory detail:  Unknown error")
                        DetailsInserted = False
                    End If
                Next

            Else
                Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Warning, "Error inserting Inventory Master:  Unknown error")
                Return False
            End If
            ' A failed master or detail insert returns False, as do a missing file and an
            ' exception, so the caller leaves the file where it is for the next sync.
            Return DetailsInserted
        Catch ex As Exception
            Logger.AppLogger.LogMsg(Logger.LogLevel.Warning, "Error Inserting handheld inventory:  " & NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' Applies inspection dates from the handheld's AssetUpdates file to stored assets and shows a
    ''' summary; returns True once every record has been tried.
    ''' </summary>
    Public Function LoadAssetUpdates(ByVal FileName As String) As Boolean
        Dim doc As New Xml.XmlDocument
        Dim RecordElement As Xml.XmlElement = Nothing
        Dim UpdatesElement As Xml.XmlElement = Nothing
        Dim AssetUpdate As AssetRecord
        Dim AssetUpdateRecordsProcessed As String = ""
        Dim AssetUpdateRecordCount As Integer = 0
        'Make sure the file exists
        Try
            ' Exit Try skips to End Function, so a missing file returns the Boolean default False.
            If Not IO.File.Exists(FileName) Then
                MsgBox("Can't find file " & FileName)
                Exit Try
            End If

            'Now Load the xml document
            doc.Load(FileName)
            ' The first top-level node is taken as the root whose children are the update records.
            UpdatesElement = CType(doc.ChildNodes(0), Xml.XmlElement)
            'Element 0 is going to be the Updaates element
            Dim StoredAssets As List(Of AssetRecord) = SysMgr.DBMgr.GetAllAssets(True)
            ' The loop variable is typed XmlElement, so any non-element child such as a comment
            ' throws and the whole load returns False.
            For Each RecordElement In UpdatesElement.ChildNodes
                'each version is a new update record
                AssetUpdate = New AssetRecord
                For Each UpdateElement As Xml.XmlElement In RecordElement.ChildNodes
                    ' Element names are matched case-insensitively and unknown ones are skipped.
                    ' The ID picks the stored asset, as Update Dates does, so only the inspection
                    ' dates sent change; an unknown ID keeps New AssetRecord, which no row matches.
                    Select Case UpdateElement.Name.ToUpper
                        Case "ASSETID"
                            AssetUpdate.AssetID = CInt(UpdateElement.InnerText)
                            AssetUpdate = If(StoredAssets.Find(Function(a) a.AssetID = AssetUpdate.AssetID), AssetUpdate)
                        Case "MONTHLYINSPECTION"
                            AssetUpdate.InspectionDate1 = CDate(UpdateElement.InnerText)
                        Case "SEMIANNUALINSPECTION"
                            AssetUpdate.InspectionDate3 = CDate(UpdateElement.InnerText)
                        Case "QUARTERLYINSPECTION"
                            AssetUpdate.InspectionDate2 = CDate(UpdateElement.InnerText)
                    End Select
                Next

                'At this point, the record is composed - let's update it in the database
                If SysMgr.DBMgr.UpdateAsset(AssetUpdate) Then
                    ' A failed update is listed by asset ID but does not stop the loop or change
                    ' the True result.
                    AssetUpdateRecordCount += 1
                Else
                    AssetUpdateRecordsProcessed &= "Error updating asset " & AssetUpdate.AssetID.ToString & vbCrLf
                End If
            Next
            ' The count goes first; for three successes and one failure on asset 9 the text reads
            ' 3 Assets updated, then Error updating asset 9.
            AssetUpdateRecordsProcessed = AssetUpdateRecordCount.ToString & " Assets updated" & vbCrLf & AssetUpdateRecordsProcessed
            MsgBox(AssetUpdateRecordsProcessed)
            ' True only means the file was read to the end; per-asset failures show only in the
            ' message.
            Return True

            'Right now, we're just going to update the assets - but maybe need to get a little fancier in the future - with messages and such
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    'Sends the given XML String to the file location specified
    Public Function SendToFile(ByVal FileName As String, ByVal Data As String, ByVal Append As Boolean) As String
        ' Writes or appends text to DeskTopDirectory and returns the full path, or Nothing after
        ' showing a message when writing fails.
        Dim dtStart As DateTime = DateTime.Now

        Try
            ' DeskTopDirectory is a shared variable changed in place, so after the first call it
            ' keeps its trailing backslash for all code that joins paths to it.
            If Not DeskTopDirectory.EndsWith("\") Then
                DeskTopDirectory &= "\"
            End If
            If Not IO.Directory.Exists(DeskTopDirectory) Then
                IO.Directory.CreateDirectory(DeskTopDirectory)
            End If

            If Append Then
                IO.File.AppendAllText(DeskTopDirectory & FileName, Data)
            Else
                IO.File.WriteAllText(DeskTopDirectory & FileName, Data)
            End If
            ' The returned path is what the Create functions check with File.Exists.
            Return DeskTopDirectory & FileName
        Catch ex As Exception
            MsgBox("error sending xml to file:  " & ex.Message)
        End Try
    End Function

    'Convenience method in case they forget about the third parameter
    Public Function SendToFile(ByVal FileName As String, ByVal Data As String) As String
        ' The two-argument form always overwrites.
        Return SendToFile(FileName, Data, False)
    End Function

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
    End Sub

    ''' <summary>
    ''' Report and summary links open their dialogs modally and dispose them on return.
    ''' </summary>
    Private Sub llCurrentInventory_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llCurrentInventory.LinkClicked
        Using frm As New frmInventorySummary
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Using frm As New frmAssetReport
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub llDuplicateBadge_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llDuplicateBadge.LinkClicked
        ' Duplicate badges are limited to administrators, the same check used for handheld sync.
        If UserSec.CurrentUser IsNot Nothing AndAlso UserSec.CurrentUser.IsAdmin Then
            Using frm As New frmDuplicateBadge
                frm.ShowDialog()
            End Using
        Else
            MsgBox("You must be an administrator to create a duplicate badge")
        End If

    End Sub

    Private Sub llLocationReport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLocationReport.LinkClicked
        Using frm As New frmLocationReport
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Only a successful transfer is reported here; a False result shows nothing.
    ''' </summary>
    Private Sub btnSyncRemoteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncRemoteData.Click
        If SysMgr.DBMgr.SyncMobileToMainDB Then
            MsgBox("Mobile Data successfully transferred")
        End If
    End Sub

    ''' <summary>
    ''' Copies the data into a new local SQL Compact database, then reruns start-up so the user logs
    ''' in again against that file.
    ''' </summary>
    Private Sub btnWorkDisconnected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWorkDisconnected.Click
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' A False result leaves WORKING_DISCONNECTED unchanged and skips the reload.
            If SysMgr.DBMgr.CreateSQLCEDatabase(True, True) Then
                WORKING_DISCONNECTED = True
                ' The rerun rebuilds DBTables, the loggers, UserSec and SysMgr, and shows the
                ' login dialog again.
                frmStartUp_Load(Nothing, Nothing)
                MsgBox("Created new database and copied data.  You may now work disconnected.  Remember that you must use the 'Sync Mobile Data' function to copy data back to main database")
            End If
        Catch ex As Exception
            MsgBox(NapexCommon.Utilities.getFullErrorMessage(ex))
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub
End Class
