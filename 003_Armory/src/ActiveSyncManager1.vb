' Wraps an OpenNETCF RAPI connection and its ActiveSync object so the desktop application can move
' files to and from a docked handheld and follow connection changes. Callers get the single shared
' instance through GetInstance. Its protected constructor creates the RAPI object and takes
' ActiveSync from it, so the WithEvents handlers are attached. Retrieval and sending are queued on
' the thread pool and report each outcome through FileTransfered. ActiveSync and RAPI
' notifications are recorded and raised again as ActiveSyncStateChange and RAPIStateChange. Every
' synchronous helper calls Connect(True) first, and the file helpers build paths by appending
' names to Globals.HandHeldDirectory or Globals.DeskTopDirectory.
Imports OpenNETCF.Desktop.Communication

Public Class ActiveSyncManager1

#Region " Private Constants "
    Private Const IDLE_TIMEOUT As Integer = 3000 '= 3 seconds
    Private Const VALID_TAG_ID_LENGTH As Integer = 16
#End Region

#Region " Public Enumerators "
    ''' <summary>
    ''' Mirrors the ActiveSync notifications one to one; each handler in the Activesync Events
    ''' region stores its value in mAsyncState before raising ActiveSyncStateChange.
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

    Public Enum RAPIStates
        Connected
        Disconnected
    End Enum

    ''' <summary>
    ''' Values come in pairs per file, a found and a not-found outcome, plus a shared
    ''' FileTransferError that the background routines raise when their Try block throws.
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
#End Region

#Region " Public Events "
    Public Delegate Sub ActiveSyncStateChangeDelegate(ByVal sender As ActiveSyncManager1, ByVal State As ActiveSyncStates)
    Public Delegate Sub RAPIStateChangeDelegate(ByVal sender As ActiveSyncManager1, ByVal State As RAPIStates)
    Public Delegate Sub FileTransferedDelegate(ByVal sender As ActiveSyncManager1, ByVal FileStatus As FileTransferStatus)
    Public Delegate Sub FileRecordCompleteDelegate(ByVal sender As ActiveSyncManager1, ByVal RecordType As FileRecordType, ByVal Record As String, ByVal Status As FileRecordStatus)

    Public Event ActiveSyncStateChange As ActiveSyncStateChangeDelegate
    Public Event RAPIStateChange As RAPIStateChangeDelegate
    Public Event FileTransfered As FileTransferedDelegate
    Public Event FileRecordComplete As FileRecordCompleteDelegate
#End Region

#Region " Private Members "
    ''' <summary>
    ''' Shared singleton, created when the type is first used. StopWithWait sets it to Nothing,
    ''' after which GetInstance builds a fresh instance.
    ''' </summary>
    Private Shared mAsyncMgr As New ActiveSyncManager1
    ''' <summary>
    ''' Starts as Inactive and afterwards holds whichever ActiveSync event arrived last.
    ''' </summary>
    Private mAsyncState As ActiveSyncStates = ActiveSyncStates.Inactive
    Private mLockObj As New Object
    ''' <summary>
    ''' WithEvents, so assigning a new RAPI object (or Nothing) moves the RAPIConnected and
    ''' RAPIDisconnected handlers to it (or detaches them).
    ''' </summary>
    Private WithEvents mRAPI As RAPI
    Private WithEvents mASync As ActiveSync
    Private mDbMgr As DBManager
    Private mIsRunning As Boolean = False
    Private mStopRequested As Boolean = False
    Private mShutDownThread As System.Threading.ManualResetEvent
    Private mGetMoveItemsFileEvent As System.Threading.ManualResetEvent
    Private mGetLocationUpdatesFileEvent As System.Threading.ManualResetEvent
    Private mSendFilesEvent As System.Threading.ManualResetEvent
    ''' <summary>
    ''' Desktop-side name given by getUniqueFileName to the last MoveItem file retrieved. It is set
    ''' only after the FileTransfered event has been raised.
    ''' </summary>
    Private mCurrentMoveFileName As String
    Private mCurrentLocationFileName As String
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Recreates the instance after StopWithWait, and separately recreates the RAPI object after
    ''' RAPIDisconnect cleared it, so callers can keep calling this after either shutdown method.
    ''' </summary>
    Public Shared Function GetInstance() As ActiveSyncManager1
        If mAsyncMgr Is Nothing Then
            mAsyncMgr = New ActiveSyncManager1
        End If

        If (mAsyncMgr.mRAPI Is Nothing) Then
            mAsyncMgr.mRAPI = New RAPI
        End If

        Return mAsyncMgr
    End Function


    ''' <summary>
    ''' Test to see if handheld device is docked
    ''' Gets ObjasyncMgr.mRAPI.DevicePresent
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property IsDevicePresent() As Boolean
        Get
            ' Returns False rather than failing once RAPIDisconnect or StopWithWait has released
            ' the RAPI object.
            If mRAPI Is Nothing Then
                Return False
            End If

            Return mRAPI.DevicePresent
        End Get
    End Property

    ''' <summary>
    ''' Gives access to current state of activesync
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ActiveSyncState() As ActiveSyncStates
        Get
            Return mAsyncState
        End Get
    End Property


    ''' <summary>
    ''' Connect to the device.  Initiates connection if not connected
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RAPIConnect()
        'if already in the proces of connecting
        If Not mRAPI.Connected Then
            mRAPI.Connect()

        End If
    End Sub

#End Region

#Region " Async Methods "
    ''' <summary>
    ''' Diconnect from the device
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RAPIDisconnect()
        If mRAPI.Connected Then
            mRAPI.Disconnect()

        End If

        ' Dropping the object detaches the WithEvents handlers, so no RAPIDisconnected
        ' notification reaches this class afterwards.
        mRAPI = Nothing
    End Sub

    ''' <summary>
    ''' Start any services that need to run.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Start()
        ' Start and Stop only flip the mIsRunning and mStopRequested flags. They open or close no
        ' connection.
        If Not mIsRunning Then
            mStopRequested = False
            mIsRunning = True
        End If
    End Sub

    ''' <summary>
    ''' Stop any services that need to be stopped
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub [Stop]()
        mStopRequested = True
        mIsRunning = False
    End Sub

    ''' <summary>
    ''' Tears down in order: releases ActiveSync, disconnects and releases RAPI, clears the shared
    ''' singleton, then clears the running flags. A later GetInstance call builds a new instance
    ''' with fresh RAPI and ActiveSync objects.
    ''' </summary>
    Public Sub StopWithWait()

        'stop services and kill threads
        If mASync IsNot Nothing Then
            mASync = Nothing
        End If

        If mRAPI IsNot Nothing Then
            If mRAPI.Connected Then
                mRAPI.Disconnect()
            End If
            mRAPI = Nothing
        End If

        If mAsyncMgr IsNot Nothing Then
            mAsyncMgr = Nothing
        End If

        Me.Stop()

    End Sub


    ''' <summary>
    ''' Moves items file and location updates file from the handheld
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetHandHeldItems() As Boolean
        ' True means only that the work was queued. Results arrive later through FileTransfered,
        ' raised on a thread-pool thread, so UI subscribers must marshal back to their own thread.
        If Not mRAPI.Connected() Then
            Return False
        End If
        'Use threadpool, tie up background thread not UI thread
        'Processing is not time sensitive

        System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf Me.GetItemsFromHandHeld))


        'success
        Return True

    End Function

    ''' <summary>
    ''' Sends location update files to the device
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SendFiles() As Boolean
        If Not mRAPI.Connected() Then
            Return False
        End If

        ' Same pattern as GetHandHeldItems: False when not connected, otherwise the outcome is
        ' reported through FileTransfered from a pool thread.
        System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf Me.SendFilesThreadEntry))

        Return True
    End Function


    ''' <summary>
    ''' Threadpool callback for spawing threads to retrieve items from the hand held
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Private Sub GetItemsFromHandHeld(ByVal state As Object)

        ' Runs the two retrievals one after the other on the same pool thread. Each catches its
        ' own errors, so a failure fetching the MoveItem file still lets the location updates
        ' fetch run.
        GetMoveItemsFileThreadEntry()
        GetLocationUpdatesFileThreadEntry()
    End Sub

    ''' <summary>
    ''' Returns the full desktop path when the file was copied. Returns an empty string when the
    ''' file is not on the device or the user answered No to the replacement prompt.
    ''' </summary>
    Public Function CopyFileToDesktop(ByVal FileName As String, ByVal ConfirmReplacement As Boolean) As String
        Dim returnfile As String
        Dim wasCopied As Boolean = True
        Dim responseBox As MsgBoxResult


        returnfile = ""
        Try
            mRAPI.Connect(True)
            If (mRAPI.DeviceFileExists(Globals.HandHeldDirectory + FileName)) Then

                ' Without ConfirmReplacement an existing desktop file is replaced silently,
                ' because the copy below passes True for overwrite.
                If (IO.File.Exists(Globals.DeskTopDirectory + FileName)) Then
                    If (ConfirmReplacement) Then
                        responseBox = MsgBox("This file already exists on the desktop, would you like to replace it?" + vbCrLf + FileName, MsgBoxStyle.YesNo, "Confirm Replacement")
                        If (responseBox = MsgBoxResult.No) Then
                            wasCopied = False
                        End If

                    End If
                End If
            Else
                wasCopied = False
            End If
            If (wasCopied) Then
                mRAPI.CopyFileFromDevice(Globals.DeskTopDirectory + FileName, Globals.HandHeldDirectory + FileName, True)
                returnfile = Globals.DeskTopDirectory + FileName
            End If
            Return returnfile
        Catch ex As Exception
            ' Any RAPI or IO failure is rethrown with the original exception kept as the inner
            ' exception.
            Throw New Exception("Error copying file to the desktop", ex)
        End Try

    End Function

    Public Function CreateHHShortcut(ByVal Folder As String, ByVal SCName As String) As Boolean
        Try
            mRAPI.Connect(True)
            mRAPI.CreateDeviceShortcut(Folder, SCName)
            Return True
        Catch ex As Exception
            ' The new exception repeats the original message but carries the original's inner
            ' exception, not the original exception itself.
            Throw New Exception("Error creating shortcut on handheld device:  " + ex.Message, ex.InnerException)
        End Try
    End Function


    ''' <summary>
    ''' Copies from a caller-supplied desktop folder. Returns the device path on success and an
    ''' empty string when nothing was copied.
    ''' </summary>
    Public Function CopyFileToHandHeld(ByVal DeskTopDir As String, ByVal FileName As String, ByVal ConfirmReplacement As Boolean) As String
        Dim returnfile As String
        Dim wasCopied As Boolean = True
        Dim responseBox As MsgBoxResult

        returnfile = ""
        Try
            mRAPI.Connect(True)
            Try
                ' Creating the handheld directory first lets the copy succeed on a device that
                ' lacks it. Failure here is ignored, so an existing directory does not abort the
                ' copy.
                mRAPI.CreateDeviceDirectory(Globals.HandHeldDirectory)
            Catch ex As Exception
                'Precautionary step, exception thrown if directory already exists
            End Try
            ' Normalises the folder so plain concatenation works: "C:\Data" becomes "C:\Data\" and
            ' then "C:\Data\a.xml".
            If Not (DeskTopDir.EndsWith("\")) Then
                DeskTopDir = DeskTopDir + "\"

            End If
            If (IO.File.Exists(DeskTopDir + FileName)) Then
                If (mRAPI.DeviceFileExists(Globals.HandHeldDirectory + FileName)) Then

                    If (ConfirmReplacement) Then
                        responseBox = MsgBox("This file already exists on the device, would you like to replace it?" + vbCrLf + FileName, MsgBoxStyle.YesNo, "Confirm replacement")
                        If (responseBox = MsgBoxResult.No) Then
                            wasCopied = False
                        End If
                    Else
                        wasCopied = True
                    End If
                End If
            Else
                wasCopied = False
            End If

            ' Case-insensitive suffix test, so "pack.zip" and "PACK.ZIP" are never sent. The test
            ' runs after any replacement prompt has already been shown.
            If (FileName.ToUpper.EndsWith("ZIP")) Then
                wasCopied = False
            End If
            If (wasCopied) Then
                mRAPI.CopyFileToDevice(DeskTopDir + FileName, Globals.HandHeldDirectory + FileName, True)
                returnfile = Globals.HandHeldDirectory + FileName
            End If
            Return returnfile
        Catch ex As Exception
            ' Only the original message is carried into the new exception. The original is not
            ' attached as its inner exception.
            Throw New Exception("Error copying file to the HandHeld:  " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same rules as the overload above, but it reads from Globals.DeskTopDirectory, does not
    ''' create the device directory and has no ZIP filter.
    ''' </summary>
    Public Function CopyFileToHandHeld(ByVal FileName As String, ByVal ConfirmReplacement As Boolean) As String
        Dim returnfile As String
        Dim wasCopied As Boolean = True
        Dim responseBox As MsgBoxResult

        returnfile = ""
        Try
            mRAPI.Connect(True)
            If (IO.File.Exists(Globals.DeskTopDirectory + FileName)) Then
                If (mRAPI.DeviceFileExists(Globals.HandHeldDirectory + FileName)) Then

                    If (ConfirmReplacement) Then
                        responseBox = MsgBox("This file already exists on the device, would you like to replace it?" + vbCrLf + FileName, MsgBoxStyle.YesNo, "Confirm replacement")
                        If (responseBox = MsgBoxResult.No) Then
                            wasCopied = False
                        End If
                    Else
                        wasCopied = True
                    End If
                End If
            Else
                wasCopied = False
            End If
            If (wasCopied) Then
                mRAPI.CopyFileToDevice(Globals.DeskTopDirectory + FileName, Globals.HandHeldDirectory + FileName, True)
                returnfile = Globals.HandHeldDirectory + FileName
            End If
            Return returnfile
        Catch ex As Exception
            Throw New Exception("Error copying file to the HandHeld", ex)
        End Try
    End Function

    ''' <summary>
    ''' True only when the file existed and the delete returned. When the file is absent, execution
    ''' falls off the end and the function returns its default, False. Any exception also gives
    ''' False.
    ''' </summary>
    Public Function DeleteFileFromHandHeld(ByVal FileName As String) As Boolean
        Try
            mRAPI.Connect(True)
            If (mRAPI.DeviceFileExists(Globals.HandHeldDirectory + FileName)) Then
                mRAPI.DeleteDeviceFile(Globals.HandHeldDirectory + FileName)
                Return True
            End If


        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the bare names of the .xml files in the handheld directory, or an empty list when
    ''' there are none.
    ''' </summary>
    Public Function ListHHFiles() As List(Of String)
        Dim fil As OpenNETCF.Desktop.Communication.FileList
        Dim fn As OpenNETCF.Desktop.Communication.FileInformation
        Dim listFiles As List(Of String)
        Try

            listFiles = New List(Of String)
            mRAPI.Connect(True)
            fil = mRAPI.EnumFiles(Globals.HandHeldDirectory + "*.xml")
            If Not (IsNothing(fil)) Then
                For Each fn In fil
                    listFiles.Add(fn.FileName)
                Next
            End If
        Catch ex As Exception
            ' Errors are shown to the user and the list gathered so far is returned, so callers
            ' never see an exception from this method.
            MsgBox("Error listing files on hendheld:  " + ex.Message)
        End Try

        Return listFiles

    End Function


    ''' <summary>
    ''' Get MoveItems file from handheld add file to desktop directory and remove from handheld
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetMoveItemsFileThreadEntry()
        Dim SearchPattern As String = "MoveItem_*.*"
        Dim NewFile As String
        Dim Files As OpenNETCF.Desktop.Communication.FileList
        Dim FileName As String

        Try
            '******** Change To List Methodology (incase more than one exists)
            Files = mRAPI.EnumFiles(Globals.HandHeldDirectory + SearchPattern)
            FileName = Nothing
            If Files IsNot Nothing Then
                ' Only the first match is taken. Any other MoveItem files stay on the device until
                ' later calls fetch them one at a time.
                For Each fi As OpenNETCF.Desktop.Communication.FileInformation In Files
                    FileName = fi.FileName
                    Exit For
                Next
            End If

            If (FileName IsNot Nothing AndAlso mRAPI.DeviceFileExists(Globals.HandHeldDirectory + FileName)) Then
                NewFile = getUniqueFileName(FileName)
                ' The device copy is deleted only after the copy to the desktop has returned. A
                ' failing copy jumps to the Catch block and leaves the file on the handheld.
                mRAPI.CopyFileFromDevice(Globals.DeskTopDirectory + NewFile, Globals.HandHeldDirectory + FileName, True)
                mRAPI.DeleteDeviceFile(Globals.HandHeldDirectory + FileName)


                RaiseEvent FileTransfered(Me, FileTransferStatus.MoveItemsRetrieved)
                mCurrentMoveFileName = NewFile
            Else

                RaiseEvent FileTransfered(Me, FileTransferStatus.MoveItemsNotPresent)
            End If
        Catch ex As Exception
            RaiseEvent FileTransfered(Me, FileTransferStatus.FileTransferError)
        End Try


    End Sub

    ''' <summary>
    ''' Get location updates file from handheld add file to desktop directory and remove from handheld
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetLocationUpdatesFileThreadEntry()
        Dim SearchPattern As String = "LocationUpdates.txt"
        Dim NewFile As String

        Try
            ' Looks for one fixed file name rather than a pattern, so at most one location update
            ' file is fetched per call.
            If (mRAPI.DeviceFileExists(Globals.HandHeldDirectory + SearchPattern)) Then
                ' This gives a name such as "LocationUpdates_<ticks>.txt". The number is the
                ' current tick count, so each retrieval gets a new name.
                NewFile = getUniqueFileName(SearchPattern)
                mRAPI.CopyFileFromDevice(Globals.DeskTopDirectory + NewFile, Globals.HandHeldDirectory + SearchPattern, True)
                ' Deleting the fetched file means a later call reports LocationUpdatesNotPresent
                ' until the handheld writes a new one.
                mRAPI.DeleteDeviceFile(Globals.HandHeldDirectory + SearchPattern)


                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationUpdatesRetrieved)
                mCurrentLocationFileName = NewFile
            Else

                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationUpdatesNotPresent)
            End If
        Catch ex As Exception
            RaiseEvent FileTransfered(Me, FileTransferStatus.FileTransferError)
        End Try

    End Sub

    ''' <summary>
    ''' Copy a file to the hand held device
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Private Sub SendFilesThreadEntry(ByVal state As Object)
        ' Sends Locations.txt and then LocationItems.txt. A missing file raises its NotPresent
        ' status and the next file is still tried. An exception during the first send skips the
        ' second and raises a single FileTransferError.
        Dim SearchPattern As String = "Locations.txt"
        'send locations.txt file to handheld
        Try
            'locations file
            If (IO.File.Exists(Globals.DeskTopDirectory + SearchPattern)) Then
                ' Passes True for overwrite, so any copy already on the handheld is replaced
                ' without a prompt.
                mRAPI.CopyFileToDevice(Globals.DeskTopDirectory + SearchPattern, Globals.HandHeldDirectory + SearchPattern, True)
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationFileSent)

            Else
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationFileNotPresent)
            End If

            'locationitems file
            SearchPattern = "LocationItems.txt"
            If (IO.File.Exists(Globals.DeskTopDirectory + SearchPattern)) Then
                mRAPI.CopyFileToDevice(Globals.DeskTopDirectory + SearchPattern, Globals.HandHeldDirectory + SearchPattern, True)
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationItemsFileSent)
            Else
                RaiseEvent FileTransfered(Me, FileTransferStatus.LocationItemsFileNotPresent)
            End If
        Catch ex As Exception
            RaiseEvent FileTransfered(Me, FileTransferStatus.FileTransferError)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a portion of the current time at the end of a file to prevent overwrite
    ''' </summary>
    ''' <param name="FileName">The filename to add the portion of the current time to.</param>
    ''' <returns>Filename.(current number of ticks as signed int64)</returns>
    ''' <remarks></remarks>
    Private Function getUniqueFileName(ByVal FileName As String) As String
        ' The name must contain a dot, or temp(1) is out of range. Only the first two
        ' dot-separated parts are used: "MoveItem_a.b.txt" with ticks 123 becomes
        ' "MoveItem_a_123.b".
        Dim temp() As String = FileName.Split("."c)

        ' Now.Ticks is printed as a whole number with no decimals.
        Return String.Format("{0}_{1}.{2}", temp(0), Now.Ticks.ToString, temp(1))

    End Function
#End Region

#Region " Activesync Events "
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
    ''' Subscribers receive only the IPChange state. The address in IP is not passed on with the
    ''' event.
    ''' </summary>
    Private Sub mActivesync_IPChange(ByVal IP As Integer) Handles mASync.IPChange
        mAsyncState = ActiveSyncStates.IPChange
        OpenNETCF.Desktop.Communication.ActiveSync.IntToDottedIP(IP)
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
    ''' The RAPI connection state is not stored in a field. Callers check Connected or
    ''' IsDevicePresent for the current value.
    ''' </summary>
    Private Sub mRAPI_RAPIConnected() Handles mRAPI.RAPIConnected

        RaiseEvent RAPIStateChange(Me, RAPIStates.Connected)

    End Sub


    Private Sub mRAPI_RAPIDisconnected() Handles mRAPI.RAPIDisconnected
        RaiseEvent RAPIStateChange(Me, RAPIStates.Disconnected)

    End Sub
#End Region


    ''' <summary>
    ''' Protected so code outside this class and its subclasses goes through GetInstance. mASync is
    ''' taken from the new RAPI object, which attaches the ActiveSync handlers above.
    ''' </summary>
    Protected Sub New()
        'Initi obj that will respond to rapi connect
        If (Me.mRAPI IsNot Nothing) Then
            Me.mRAPI = Nothing
        End If

        Me.mRAPI = New RAPI
        'Init obj that will manage activesync
        Me.mASync = mRAPI.ActiveSync

    End Sub

End Class
