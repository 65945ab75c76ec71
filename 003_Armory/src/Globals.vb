''' <summary>
''' Shared application-wide state: the current user's security object, handheld and desktop
''' directory paths, connection flags, table names, the system manager and a COM port name.
''' </summary>
Module Globals

    Public UserSec As UserSecurity


    Public HandHeldDirectory As String = My.Settings.HandHeldPath
    Public DeskTopDirectory As String = My.Application.Info.DirectoryPath & "\"
    Public IsConnectedToMainDatabase As Boolean = False

    Public DBTables As New List(Of String)
    Public WORKING_DISCONNECTED As Boolean = False
    Public SysMgr As SystemManager = Nothing
    Public L400ComPort As String
End Module
