Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.9.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Private Shared addedHandlerLockObject As New Object()
        Private Shared addedHandler As Boolean

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("de-DE")> _
        Public Property CultureInfo() As String
            Get
                Return CType(Me("CultureInfo"), String)
            End Get
            Set(ByVal value As String)
                Me("CultureInfo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property AutoLoadConfig() As Boolean
            Get
                Return CType(Me("AutoLoadConfig"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AutoLoadConfig") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CheckComPort() As Boolean
            Get
                Return CType(Me("CheckComPort"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CheckComPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CloseClientOnStop() As Boolean
            Get
                Return CType(Me("CloseClientOnStop"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CloseClientOnStop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property OpcOn() As Boolean
            Get
                Return CType(Me("OpcOn"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("OpcOn") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("integraShell.OPCServer")> _
        Public Property OpcServer() As String
            Get
                Return CType(Me("OpcServer"), String)
            End Get
            Set(ByVal value As String)
                Me("OpcServer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("OPC_Cooper")> _
        Public Property OpcUserLevelKey() As String
            Get
                Return CType(Me("OpcUserLevelKey"), String)
            End Get
            Set(ByVal value As String)
                Me("OpcUserLevelKey") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("UserName")> _
        Public Property OpcUserNameKey() As String
            Get
                Return CType(Me("OpcUserNameKey"), String)
            End Get
            Set(ByVal value As String)
                Me("OpcUserNameKey") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("UserLevel")> _
        Public Property OpcKey1() As String
            Get
                Return CType(Me("OpcKey1"), String)
            End Get
            Set(ByVal value As String)
                Me("OpcKey1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("SessionID")> _
        Public Property OpcKey2() As String
            Get
                Return CType(Me("OpcKey2"), String)
            End Get
            Set(ByVal value As String)
                Me("OpcKey2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("ComputerName")> _
        Public Property OpcKey3() As String
            Get
                Return CType(Me("OpcKey3"), String)
            End Get
            Set(ByVal value As String)
                Me("OpcKey3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property UserPath() As String
            Get
                Return CType(Me("UserPath"), String)
            End Get
            Set(ByVal value As String)
                Me("UserPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StationenPath() As String
            Get
                Return CType(Me("StationenPath"), String)
            End Get
            Set(ByVal value As String)
                Me("StationenPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property WindowState() As String
            Get
                Return CType(Me("WindowState"), String)
            End Get
            Set(ByVal value As String)
                Me("WindowState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("870;645")> _
        Public Property WindowSize() As String
            Get
                Return CType(Me("WindowSize"), String)
            End Get
            Set(ByVal value As String)
                Me("WindowSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("100000;-100000")> _
        Public Property WindowPos() As String
            Get
                Return CType(Me("WindowPos"), String)
            End Get
            Set(ByVal value As String)
                Me("WindowPos") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property mProRemoteVersion() As String
            Get
                Return CType(Me("mProRemoteVersion"), String)
            End Get
            Set(ByVal value As String)
                Me("mProRemoteVersion") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("30")> _
        Public ReadOnly Property LbMaxDateien() As Integer
            Get
                Return CType(Me("LbMaxDateien"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("30")> _
        Public ReadOnly Property LbMaxGröße() As Integer
            Get
                Return CType(Me("LbMaxGröße"), Integer)
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property LbHexDumps() As Boolean
            Get
                Return CType(Me("LbHexDumps"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LbHexDumps") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SyslogServer() As String
            Get
                Return CType(Me("SyslogServer"), String)
            End Get
            Set(ByVal value As String)
                Me("SyslogServer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("8")> _
        Public Property LbLogLevel() As Byte
            Get
                Return CType(Me("LbLogLevel"), Byte)
            End Get
            Set(ByVal value As Byte)
                Me("LbLogLevel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property DeleteXiBaseCache() As Boolean
            Get
                Return CType(Me("DeleteXiBaseCache"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DeleteXiBaseCache") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("‡¶³¢•£" & Global.Microsoft.VisualBasic.ChrW(129))> _
        Public Property UserPasswort() As String
            Get
                Return CType(Me("UserPasswort"), String)
            End Get
            Set(ByVal value As String)
                Me("UserPasswort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property SystrayLaunch() As Boolean
            Get
                Return CType(Me("SystrayLaunch"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SystrayLaunch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property SwUpdate() As Boolean
            Get
                Return CType(Me("SwUpdate"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SwUpdate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property ExcelExport() As Boolean
            Get
                Return CType(Me("ExcelExport"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ExcelExport") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property AutoBackup() As Boolean
            Get
                Return CType(Me("AutoBackup"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AutoBackup") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute, Global.System.Diagnostics.DebuggerNonUserCodeAttribute, Global.System.Configuration.DefaultSettingValueAttribute("15")> _
        Public Property SwInfoRefreshTime() As Integer
            Get
                Return CType(Me("SwInfoRefreshTime"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SwInfoRefreshTime") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DefaultInstallPath() As String
            Get
                Return CType(Me("DefaultInstallPath"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultInstallPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DefaultParameterBackupPath() As String
            Get
                Return CType(Me("DefaultParameterBackupPath"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultParameterBackupPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("3")> _
        Public Property ParameterBackupFolderFormat() As Integer
            Get
                Return CType(Me("ParameterBackupFolderFormat"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ParameterBackupFolderFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property SaveControllerInfo() As Boolean
            Get
                Return CType(Me("SaveControllerInfo"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SaveControllerInfo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property StartXiSeverWithDebug() As Boolean
            Get
                Return CType(Me("StartXiSeverWithDebug"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("StartXiSeverWithDebug") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ZALLENIX.mProRemote.My.MySettings
            Get
                Return Global.ZALLENIX.mProRemote.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
