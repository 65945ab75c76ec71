' Stand-in for OpenNETCF.Desktop.Communication (RAPI over ActiveSync to a Windows Mobile handheld),
' which can't be had here. The device's file system is a folder named by the environment variable
' ARMORY_HANDHELD: device paths such as "\My Documents\Armory\AllAssets.XML" map into it, and the
' device is present when that folder exists. Only the members Armory calls.
Imports System.IO

Public Class FileInformation
    Public FileName As String
End Class

''' <summary>An untyped list of FileInformation, as callers walk it with any loop variable type.</summary>
Public Class FileList
    Inherits ArrayList
End Class

Public Class RAPI
    Public Event RAPIConnected()
    Public Event RAPIDisconnected()

    Private mConnected As Boolean
    Private mActiveSync As New ActiveSync

    Private Shared ReadOnly Property DeviceRoot() As String
        Get
            Return Environment.GetEnvironmentVariable("ARMORY_HANDHELD")
        End Get
    End Property

    ''' <summary>The local path that stands for a device path (backslashes, any case of the separators).</summary>
    Private Shared Function LocalPath(ByVal DevicePath As String) As String
        Return Path.Combine(DeviceRoot, DevicePath.Replace("\"c, "/"c).TrimStart("/"c))
    End Function

    Public ReadOnly Property DevicePresent() As Boolean
        Get
            Return Not String.IsNullOrEmpty(DeviceRoot) AndAlso Directory.Exists(DeviceRoot)
        End Get
    End Property

    Public ReadOnly Property Connected() As Boolean
        Get
            Return mConnected AndAlso DevicePresent
        End Get
    End Property

    Public ReadOnly Property ActiveSync() As ActiveSync
        Get
            Return mActiveSync
        End Get
    End Property

    Public Sub Connect()
        Connect(True)
    End Sub

    Public Sub Connect(ByVal WaitForInit As Boolean)
        If Not DevicePresent Then Throw New IOException("No device is connected")
        If Not mConnected Then
            mConnected = True
            RaiseEvent RAPIConnected()
        End If
    End Sub

    Public Sub Disconnect()
        If mConnected Then
            mConnected = False
            RaiseEvent RAPIDisconnected()
        End If
    End Sub

    Private Function Ready(ByVal DevicePath As String) As String
        If Not Connected Then Throw New IOException("Not connected to the device")
        Return LocalPath(DevicePath)
    End Function

    Public Sub CreateDeviceDirectory(ByVal DevicePath As String)
        Directory.CreateDirectory(Ready(DevicePath))
    End Sub

    Public Sub CopyFileToDevice(ByVal LocalFile As String, ByVal DeviceFile As String, ByVal Overwrite As Boolean)
        File.Copy(LocalFile, Ready(DeviceFile), Overwrite)
    End Sub

    Public Sub CopyFileFromDevice(ByVal LocalFile As String, ByVal DeviceFile As String, ByVal Overwrite As Boolean)
        File.Copy(Ready(DeviceFile), LocalFile, Overwrite)
    End Sub

    Public Function DeviceFileExists(ByVal DeviceFile As String) As Boolean
        Return File.Exists(Ready(DeviceFile))
    End Function

    Public Sub DeleteDeviceFile(ByVal DeviceFile As String)
        File.Delete(Ready(DeviceFile))
    End Sub

    ''' <summary>The files of a device folder whose names match the pattern, without regard to case, as on the device.</summary>
    Public Function EnumFiles(ByVal FileName As String) As FileList
        Dim p As String = Ready(FileName)
        Dim folder As String = Path.GetDirectoryName(p)
        Dim pattern As String = Path.GetFileName(p).ToUpperInvariant
        Dim list As New FileList
        If Directory.Exists(folder) Then
            For Each f As String In Directory.GetFiles(folder)
                If Path.GetFileName(f).ToUpperInvariant Like pattern Then list.Add(New FileInformation With {.FileName = Path.GetFileName(f)})
            Next
        End If
        Return list
    End Function

    ''' <summary>Writes a device shortcut file that points at the target, as Windows CE keeps them ("length#target").</summary>
    Public Sub CreateDeviceShortcut(ByVal ShortcutName As String, ByVal Target As String)
        File.WriteAllText(Ready(ShortcutName), Target.Length & "#" & Target)
    End Sub
End Class

''' <summary>ActiveSync's connection events. The folder device has no ActiveSync link of its own, so none is raised.</summary>
Public Class ActiveSync
    Public Event Active()
    Public Event Answer()
    Public Event Disconnect()
    Public Event [Error]()
    Public Event Inactive()
    Public Event IPChange(ByVal IP As Integer)
    Public Event Listen()
    Public Event Terminated()

    ''' <summary>An IPv4 address held in an Integer (first octet in the low byte) as dotted text.</summary>
    Public Shared Function IntToDottedIP(ByVal IP As Integer) As String
        Return New Net.IPAddress(BitConverter.GetBytes(IP)).ToString
    End Function
End Class
