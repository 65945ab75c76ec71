' Wraps a RAPI/ActiveSync connection to a handheld device as one shared instance and uses it to
' move files between a desktop folder and a device folder, both taken from Globals. ActiveSync and
' RAPI callbacks are caught through WithEvents fields, stored where needed and re-raised as this
' class's own state-change events. The public copy, delete, list and shortcut methods run on the
' caller's thread and connect first. GetHandHeldItems and SendFiles instead queue work on the
' thread pool and report each outcome only through FileTransfered. Retrieved files get a
' tick-based desktop name and are then deleted from the device.
Imports System.IO
Imports System.Threading
Imports OpenNETCF.Desktop.Communication
Imports System.Data.SqlServerCe

Public Class ActiveSyncManager

    Private Const IDLE_TIMEOUT As Integer = 3000
    Private Const VALID_TAG_ID_LENGTH As Integer = 16

#Region " Events "
    ''' <summary>
    ''' Mirrors the ActiveSync callbacks one to one; each handler below stores the matching value in
    ''' mAsyncState and raises ActiveSyncStateChange with it.
    ''' </summary>
    Public Enum ActiveSyncStates
        Active
        Answer
        Disconnect
        [Error]
        Inactive
        IPChange
        Listening
        Terminated
    End Enum
    Public Delegate Sub ActiveSyncStateChangeDelegate(ByVal sender As ActiveSyncManager, ByVal State As ActiveSyncStates)
    Public Event ActiveSyncStateChange As ActiveSyncStateChangeDelegate

    Public Enum RAPIStates
        Connected
        Disconnected
    End Enum
    Public Delegate Sub RAPIStateChangeDelegate(ByVal sender As ActiveSyncManager, ByVal State As RAPIStates)
    Public Event RAPIStateChange As RAPIStateChangeDelegate

    ''' <summary>
    ''' Each value reports one outcome of a background transfer. Retrieval yields one MoveItems and
    ''' one LocationUpdates value per run, and sending yields one Location and one LocationItems
    ''' value, unless FileTransferError replaces the rest of that run.
    ''' </summary>
    Public Enum FileTransferStatus
        MoveItemsRetrieved
        MoveItemsNotPresent
        LocationUpdatesRetrieved
        LocationUpdatesNotPresent
        LocationFileSent
        LocationFileNotPresent
        LocationItemsFileSent
        LocationItemsFileNotPresent
        FileTransferError
    End Enum
    Public Delegate Sub FileTransferedDelegate(ByVal sender As ActiveSyncManager, ByVal FileStatus As FileTransferStatus)
    Public Event FileTransfered As FileTransferedDelegate

    Public Enum FileRecordType
        MoveItem
        LocationUpdate
    End Enum
    Public Enum FileRecordStatus
        NoTagXRefRecord
        UnknownDatabaseError
        Success
        FailedDatabase
        TagXRefDoesNotMatch
        MultipleRecordsTagXRef
        InvalidRecordFormat
    End Enum
    Public Delegate Sub FileRecordCompleteDelegate(ByVal sender As ActiveSyncManager, ByVal RecordType As FileRecordType, ByVal Record As String, ByVal Status As FileRecordStatus)
    Public Event FileRecordComplete As FileRecordCompleteDelegate

#End Region

    ''' <summary>
    ''' Created when the type is first used; the constructor is Protected, so outside code reaches
    ''' the object only through GetInstance, which returns this same object every time.
    ''' </summary>
    Private Shared mAsyncMgr As New ActiveSyncManager

    Public Shared Function GetInstance() As ActiveSyncManager
        Return ActiveSyncManager.mAsyncMgr
    End Function

    ''' <summary>
    ''' Returns False rather than failing when the RAPI object does not exist; otherwise it reports
    ''' the library's own device-present flag.
    ''' </summary>
    Public ReadOnly Property IsDevicePresent() As Boolean
        Get
            If mRAPI Is Nothing Then Return False
            Return mRAPI.DevicePresent
        End Get
    End Property

    ''' <summary>
    ''' Stays Inactive until the first ActiveSync callback arrives, and after that holds whichever
    ''' callback came last.
    ''' </summary>
    Private mAsyncState As ActiveSyncStates = ActiveSyncStates.Inactive
    Public ReadOnly Property ActiveSyncState() As ActiveSyncStates
        Get
            Return mAsyncState
        End Get
    End Property

    ''' <summary>
    ''' Connects only when not already connected, so calling it repeatedly is harmless; unlike
    ''' IsDevicePresent, it expects mRAPI to exist.
    ''' </summary>
    Public Sub RAPIConnect()
        If Not mRAPI.Connected Then
            mRAPI.Connect()
        End If
    End Sub

    Public Sub RAPIDisconnect()
        If mRAPI.Connected Then
            mRAPI.Disconnect()
        End If
    End Sub

    Private mLockObj As New Object
    ''' <summary>
    ''' Only sets the two flags, and a second Start while running returns at once without resetting
    ''' mStopRequested.
    ''' </summary>
    Public Sub Start()
        If mIsRunning Then Return
        mStopRequested = False
        mIsRunning = True
    End Sub

    Public Sub [Stop]()
        mStopRequested = True
        mIsRunning = False
    End Sub

    ''' <summary>
    ''' Disconnects RAPI first and then clears the running flags; nothing in it blocks until queued
    ''' transfers finish.
    ''' </summary>
    Public Sub StopWithWait()
        RAPIDisconnect()
        [Stop]()
    End Sub

    ''' <summary>
    ''' True means only that the work was queued, not that any file arrived. The results come later
    ''' as FileTransfered events raised on a thread-pool thread, so UI handlers must marshal to
    ''' their own thread.
    ''' </summary>
    Public Function GetHandHeldItems() As Boolean
        If Not mRAPI.Connected Then Return False
        ThreadPool.QueueUserWorkItem(AddressOf GetItemsFromHandHeld)
        Return True
    End Function

    Public Function SendFiles() As Boolean
        If Not mRAPI.Connected Then Return False
        ThreadPool.QueueUserWorkItem(AddressOf SendFilesThreadEntry)
        Return True
    End Function

    ''' <summary>
    ''' Runs both retrievals in order on one pool thread, so the move-item events are always raised
    ''' before the location-update event.
    ''' </summary>
    Private Sub GetItemsFromHandHeld(ByVal state As Object)
        GetMoveItemsFileThreadEntry()
        GetLocationUpdatesFileThreadEntry()
    End Sub


    ''' <summary>
    ''' Copies a file from the handheld to the deskop
    ''' </summary>
    ''' <param name="FileName">File to copy</param>
    ''' <param name="ConfirmReplacement">True to have a pop-up asking to replace the file if it exists in the deskop folder.
    ''' False to silently replace the file.</param>
    ''' <returns>FileName of the file created in the deskop directory if the function succeeds, otherwise returns empty string</returns>
    Public Function CopyFileToDesktop(ByVal FileName As String, ByVal ConfirmReplacement As Boolean) As String
        Dim bDoCopy As Boolean = True
        Dim OutFilePath As String = ""
        Try
            ' Connects on every call, so the method can be used without calling RAPIConnect first.
            mRAPI.Connect(True)
            If mRAPI.DeviceFileExists(Globals.HandHeldDirectory & FileName) Then
                If System.IO.File.Exists(Globals.DeskTopDirectory & FileName) Then
                    If ConfirmReplacement Then
                        Dim MsgBoxRes As Integer
                        MsgBoxRes = MsgBox("This file already exists on the desktop, would you like to replace it?" & vbCrLf & FileName, _
                                                           MsgBoxStyle.YesNo, "Confirm Replacement")
                        ' 7 is the No result of MsgBox; declining keeps the desktop file and
                        ' leaves OutFilePath empty.
                        If MsgBoxRes = 7 Then
                            bDoCopy = False
                        End If
                    End If
                End If
            Else
                ' A missing device file is not an error; the caller gets an empty string rather
                ' than an exception.
                bDoCopy = False
            End If

            If bDoCopy Then
                mRAPI.CopyFileFromDevice(Globals.DeskTopDirectory & FileName, Globals.HandHeldDirectory & FileName, True)
                OutFilePath = Globals.DeskTopDirectory & FileName
            End If

            Return OutFilePath

        Catch ex As Exception
            ' Any failure, including from Connect, is rethrown with the original exception kept as
            ' the inner exception.
            Throw New Exception("Error copying file to the desktop", ex)
        End Try

    End Function
    Public Function CreateHHShortcut(ByVal Folder As String, ByVal SCName As String) As Boolean
        Try
            mRAPI.Connect(True)
            mRAPI.CreateDeviceShortcut(Folder, SCName)
            Return True
        Catch ex As Exception
            ' The new exception copies the original message text but chains the original's inner
            ' exception, not the original itself.
            Throw New Exception("Error creating shortcut on handheld device:  " & ex.Message, ex.InnerException)
        End Try
    End Function
    ''' <summary>
    ''' Takes the desktop folder as an argument, creates the device folder if needed, and never
    ''' copies a name ending in ZIP, for example "data.zip" or "data.ZIP", which returns an empty
    ''' string.
    ''' </summary>
    Public Function CopyFileToHandHeld(ByVal DeskTopDir As String, ByVal FileName As String, ByVal ConfirmReplacement As Boolean) As String
        Dim bDoCopy As Boolean = True
        Dim OutFilePath As String = ""
        Try
            mRAPI.Connect(True)

            ' The result of creating the device folder is ignored, so a failure here, for example
            ' because the folder already exists, does not stop the copy.
            Try
                mRAPI.CreateDeviceDirectory(Globals.HandHeldDirectory)
            Catch ex As Exception
            End Try

            ' Adds the separator so that "C:\Data" plus "a.txt" becomes "C:\Data\a.txt" and not
            ' "C:\Dataa.txt".
            If Not DeskTopDir.EndsWith("\") Then DeskTopDir &= "\"

            If System.IO.File.Exists(DeskTopDir & FileName) Then
                If mRAPI.DeviceFileExists(Globals.HandHeldDirectory & FileName) Then
                    If ConfirmReplacement Then
                        Dim MsgBoxRes As Integer
                        MsgBoxRes = MsgBox("This file already exists on the device, would you like to replace it?" & vbCrLf & FileName, _
                                                           MsgBoxStyle.YesNo, "Confirm replacement")
                        If MsgBoxRes = 7 Then
                            bDoCopy = False
                        End If
                    Else
                        bDoCopy = True
                    End If
                End If
            Else
                bDoCopy = False
            End If


            ' Checked after the existence and confirmation steps, so the user may be asked about a
            ' ZIP file that is then not copied.
            If FileName.ToUpper.EndsWith("ZIP") Then
                bDoCopy = False
            End If
            If bDoCopy Then
                mRAPI.CopyFileToDevice(DeskTopDir & FileName, Globals.HandHeldDirectory & FileName, True)
                OutFilePath = Globals.HandHeldDirectory & FileName
            End If

            Return OutFilePath
        Catch ex As Exception
            ' Only the message text is kept here; the original exception is not chained.
            Throw New Exception("Error copying file to the HandHeld:  " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Like the overload above but always reads from Globals.DeskTopDirectory, does not create the
    ''' device folder and copies ZIP files too.
    ''' </summary>
    Public Function CopyFileToHandHeld(ByVal FileName As String, ByVal ConfirmReplacement As Boolean) As String
        Dim bDoCopy As Boolean = True
        Dim OutFilePath As String = ""
        Try
            mRAPI.Connect(True)
            If System.IO.File.Exists(Globals.DeskTopDirectory & FileName) Then
                If mRAPI.DeviceFileExists(Globals.HandHeldDirectory & FileName) Then
                    If ConfirmReplacement Then
                        Dim MsgBoxRes As Integer
                        MsgBoxRes = MsgBox("This file already exists on the device, would you like to replace it?" & vbCrLf & FileName, _
                                                           MsgBoxStyle.YesNo, "Confirm replacement")
                        If MsgBoxRes = 7 Then
                            bDoCopy = False
                        End If
                    Else
                        bDoCopy = True
                    End If
                End If
            Else
                bDoCopy = False
            End If

            If bDoCopy Then
                mRAPI.CopyFileToDevice(Globals.DeskTopDirectory & FileName, Globals.HandHeldDirectory & FileName, True)
                OutFilePath = Globals.HandHeldDirectory & FileName
            End If

            Return OutFilePath
        Catch ex As Exception
            Throw New Exception("Error copying file to the HandHeld", ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the file existed and was deleted. A missing file reaches the end of
    ''' the function and so returns False, the Boolean default, and any exception is swallowed as
    ''' False.
    ''' </summary>
    Public Function DeleteFileFromHandHeld(ByVal FileName As String) As Boolean
        Try
            mRAPI.Connect(True)
            If mRAPI.DeviceFileExists(Globals.HandHeldDirectory & FileName) Then
                mRAPI.DeleteDeviceFile(Globals.HandHeldDirectory & FileName)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Lists only .xml names in the device folder. On an error it shows a message box and returns
    ''' what was collected so far, which may be an empty list.
    ''' </summary>
    Public Function ListHHFiles() As List(Of String)
        Dim retList As New List(Of String)
        Try
            mRAPI.Connect(True)
            Dim FileInfo As FileList
            FileInfo = mRAPI.EnumFiles(Globals.HandHeldDirectory & "*.xml")
            If Not IsNothing(FileInfo) Then
                For Each objFI As FileInformation In FileInfo
                    retList.Add(objFI.FileName)
                Next
            End If
        Catch ex As Exception
            MsgBox("Error listing files on hendheld:  " & ex.Message)
        End Try
        Return retList
    End Function
    Private mCurrentMoveFileName As String
    ''' <summary>
    ''' Pulls every "MoveItem_*.*" file from the device. Each is copied under a fresh desktop name,
    ''' for example "MoveItem_1.txt" becomes "MoveItem_1_&lt;ticks&gt;.txt", and only then deleted
    ''' from the device, so a failed copy leaves the device file in place.
    ''' </summary>
    Private Sub GetMoveItemsFileThreadEntry()
        Dim FileName As String = "MoveItem_*.*"
        Try
            Dim files As FileList
            Dim fn As FileInformation
            Dim bRetrieved As Boolean = False
            files = mRAPI.EnumFiles(Globals.HandHeldDirectory & FileName)
            If Not IsNothing(files) Then
                For Each fn In files
                    FileName = fn.FileName
                    ' Rechecks each listed file before copying, so a file removed after the
                    ' enumeration is skipped rather than raising an error.
                    If mRAPI.DeviceFileExists(Globals.HandHeldDirectory & FileName) Then
                        Dim DesktopFilename As String
                        DesktopFilename = getUniqueFileName(FileName)
                        mRAPI.CopyFileFromDevice(Globals.DeskTopDirectory & DesktopFilename, Globals.HandHeldDirectory & FileName, True)
                        mRAPI.DeleteDeviceFile(Globals.HandHeldDirectory & FileName)
                        ' Overwritten on every pass, so after several files this holds only the
                        ' last desktop name.
                        mCurrentMoveFileName = DesktopFilename
                        bRetrieved = True
                    End If
                Next
            End If
            ' One event sums up the whole loop; an exception part way through raises only
            ' FileTransferError and leaves the remaining files on the device.
            If bRetrieved Then
                RaiseEvent FileTransfered(Me, FileTransferStatus.MoveItemsRetrieved)
            Else
                RaiseEvent FileTransfered(Me, FileTransferStatus.MoveItemsNotPresent)
            End If
        Catch ex As Exception
            RaiseEvent FileTransfered(Me, FileTransferStatus.FileTransferError)
        End Try
    End Sub
    Private mCurrentLocationFileName As String
    ''' <summary>
    ''' Handles the single fixed file "LocationUpdates.txt" with the same copy-then-delete order as
    ''' the move items.
    ''' </summary>
    Private Sub GetLocationUpdatesFileThreadEntry()
        Dim FileName As String = "LocationUpdates.txt"
        Try
            If mRAPI.DeviceFileExists(Globals.HandHeldDirectory & FileName) Then
                Dim DesktopFilename As String
                DesktopFilename = getUniqueFileName(FileName)
                mRAPI.CopyFileFromDevice(Globals.DeskTopDirectory & DesktopFilename, Globals.HandHeldDirectory & FileName, True)
                mRAPI.DeleteDeviceFile(Globals.HandHeldDirectory & FileName)
                ' The event is raised before mCurrentLocationFileName is assigned on the next
                ' line.
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationUpdatesRetrieved)
                mCurrentLocationFileName = DesktopFilename
            Else
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationUpdatesNotPresent)
            End If
        Catch ex As Exception
            RaiseEvent FileTransfered(Me, FileTransferStatus.FileTransferError)
        End Try
    End Sub
    Private mGetMoveItemsFileEvent As ManualResetEvent
    Private mGetLocationUpdatesFileEvent As ManualResetEvent
    Private mSendFilesEvent As ManualResetEvent

    ''' <summary>
    ''' Pushes the two fixed desktop files to the device in order, overwriting existing copies. A
    ''' missing file only raises its NotPresent event and the method goes on to the next file, but
    ''' an exception on the first file skips the second.
    ''' </summary>
    Private Sub SendFilesThreadEntry(ByVal state As Object)
        Dim FileName As String = "Locations.txt"
        Try
            If System.IO.File.Exists(Globals.DeskTopDirectory & FileName) Then
                mRAPI.CopyFileToDevice(Globals.DeskTopDirectory & FileName, Globals.HandHeldDirectory & FileName, True)
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationFileSent)
            Else
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationFileNotPresent)
            End If
            FileName = "LocationItems.txt"
            If System.IO.File.Exists(Globals.DeskTopDirectory & FileName) Then
                mRAPI.CopyFileToDevice(Globals.DeskTopDirectory & FileName, Globals.HandHeldDirectory & FileName, True)
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationItemsFileSent)
            Else
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationItemsFileNotPresent)
            End If
        Catch ex As Exception
            RaiseEvent FileTransfered(Me, FileTransferStatus.FileTransferError)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the current tick count before the extension, so "LocationUpdates.txt" becomes
    ''' "LocationUpdates_<ticks>.txt" and each call gives a new name.
    ''' Only the text before the first dot and between the first and second dots is used, so "a.b.c"
    ''' loses ".c" and a name with no dot throws.
    ''' </summary>
    Private Function getUniqueFileName(ByVal FileName As String) As String
        Dim FileNames() As String = FileName.Split("."c)
        Return String.Format("{0}_{1}.{2}", FileNames(0), Now.Ticks.ToString, FileNames(1))
    End Function


    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses below are attached when these fields are
    ''' assigned in the constructor.
    ''' </summary>
    Private WithEvents mASync As ActiveSync
    Private WithEvents mRAPI As RAPI

    Private Sub mActivesync_Active() Handles mASync.Active
        mAsyncState = ActiveSyncStates.Active
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    Private Sub mActivesync_Answer() Handles mASync.Answer
        mAsyncState = ActiveSyncStates.Answer
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    Private Sub mActivesync_Disconnect() Handles mASync.Disconnect
        mAsyncState = ActiveSyncStates.Disconnect
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    Private Sub mActivesync_Error() Handles mASync.Error
        mAsyncState = ActiveSyncStates.Error
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    Private Sub mActivesync_Inactive() Handles mASync.Inactive
        mAsyncState = ActiveSyncStates.Inactive
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    ''' <summary>
    ''' The address is converted to dotted form, but the raised event carries only the state, not
    ''' the address.
    ''' </summary>
    Private Sub mActivesync_IPChange(ByVal IP As Integer) Handles mASync.IPChange
        Dim DottedIP As String

        mAsyncState = ActiveSyncStates.IPChange

        DottedIP = ActiveSync.IntToDottedIP(IP)

        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    Private Sub mActivesync_Listen() Handles mASync.Listen
        mAsyncState = ActiveSyncStates.Listening
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    Private Sub mActivesync_Terminated() Handles mASync.Terminated
        mAsyncState = ActiveSyncStates.Terminated
        RaiseEvent ActiveSyncStateChange(Me, mAsyncState)
    End Sub

    ''' <summary>
    ''' Both RAPI handlers simply forward the library's connect and disconnect callbacks as
    ''' RAPIStateChange.
    ''' </summary>
    Private Sub mRAPI_RAPIConnected() Handles mRAPI.RAPIConnected
        RaiseEvent RAPIStateChange(Me, RAPIStates.Connected)
    End Sub

    Private Sub mRAPI_RAPIDisconnected() Handles mRAPI.RAPIDisconnected
        RaiseEvent RAPIStateChange(Me, RAPIStates.Disconnected)
    End Sub

    Private mDbMgr As DBManager
    ''' <summary>
    ''' In the code here these flags are changed only by Start, Stop and StopWithWait.
    ''' </summary>
    Private mIsRunning As Boolean = False
    Private mStopRequested As Boolean = False
    Private mShutDownThread As ManualResetEvent

    ''' <summary>
    ''' RAPI must be created first because the ActiveSync object is read from it; assigning both
    ''' fields attaches their event handlers.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        mRAPI = New RAPI
        mASync = mRAPI.ActiveSync
    End Sub


End Class
