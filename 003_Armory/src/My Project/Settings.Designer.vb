'------------------------------------------------------------------------------
' The strongly typed My.Settings class of Settings.settings (every setting user-scoped, so Setup
' can change and Save them), and the My.Settings property that returns its default instance.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SQLConnectionString() As String
            Get
                Return CType(Me("SQLConnectionString"), String)
            End Get
            Set(ByVal value As String)
                Me("SQLConnectionString") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/tmp/armory/Armory.sdf")> _
        Public Property SQLCEFileLocation() As String
            Get
                Return CType(Me("SQLCEFileLocation"), String)
            End Get
            Set(ByVal value As String)
                Me("SQLCEFileLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property DBServerName() As String
            Get
                Return CType(Me("DBServerName"), String)
            End Get
            Set(ByVal value As String)
                Me("DBServerName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DBName() As String
            Get
                Return CType(Me("DBName"), String)
            End Get
            Set(ByVal value As String)
                Me("DBName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DBUserID() As String
            Get
                Return CType(Me("DBUserID"), String)
            End Get
            Set(ByVal value As String)
                Me("DBUserID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DBPassWord() As String
            Get
                Return CType(Me("DBPassWord"), String)
            End Get
            Set(ByVal value As String)
                Me("DBPassWord") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/tmp/armory/")> _
        Public Property BackUpLocation() As String
            Get
                Return CType(Me("BackUpLocation"), String)
            End Get
            Set(ByVal value As String)
                Me("BackUpLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property SettingsUpgraded() As Boolean
            Get
                Return CType(Me("SettingsUpgraded"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SettingsUpgraded") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property IsBaseStation() As Boolean
            Get
                Return CType(Me("IsBaseStation"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsBaseStation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/Armory/")> _
        Public Property HandHeldPath() As String
            Get
                Return CType(Me("HandHeldPath"), String)
            End Get
            Set(ByVal value As String)
                Me("HandHeldPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("S002")> _
        Public Property ReaderType() As String
            Get
                Return CType(Me("ReaderType"), String)
            End Get
            Set(ByVal value As String)
                Me("ReaderType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/tmp/armory/ttyS002")> _
        Public Property S002ComPort() As String
            Get
                Return CType(Me("S002ComPort"), String)
            End Get
            Set(ByVal value As String)
                Me("S002ComPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property L400IPAddress() As String
            Get
                Return CType(Me("L400IPAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("L400IPAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property L400UseUSB() As Boolean
            Get
                Return CType(Me("L400UseUSB"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("L400UseUSB") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
        Public Property InventoryAntennaPower() As Integer
            Get
                Return CType(Me("InventoryAntennaPower"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("InventoryAntennaPower") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
        Public Property CheckOutWindowAntennaPower() As Integer
            Get
                Return CType(Me("CheckOutWindowAntennaPower"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("CheckOutWindowAntennaPower") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Armory.My.MySettings
            Get
                Return Global.Armory.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
