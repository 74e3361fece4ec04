Option Strict On
Option Explicit On

Namespace My

    'User settings of the plug-in (My.Settings), in the shape that the settings designer generates.
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Favourites() As String
            Get
                Return CType(Me("Favourites"), String)
            End Get
            Set
                Me("Favourites") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DefFavWindowKeepOnTop() As Boolean
            Get
                Return CType(Me("DefFavWindowKeepOnTop"), Boolean)
            End Get
            Set
                Me("DefFavWindowKeepOnTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("420, 420")>
        Public Property DefFavWindowSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("DefFavWindowSize"), Global.System.Drawing.Size)
            End Get
            Set
                Me("DefFavWindowSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>
        Public Property DefFavWindowLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("DefFavWindowLocation"), Global.System.Drawing.Point)
            End Get
            Set
                Me("DefFavWindowLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DefShowTip2() As Boolean
            Get
                Return CType(Me("DefShowTip2"), Boolean)
            End Get
            Set
                Me("DefShowTip2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpgradeSettings() As Boolean
            Get
                Return CType(Me("UpgradeSettings"), Boolean)
            End Get
            Set
                Me("UpgradeSettings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LogFileFolderV2() As String
            Get
                Return CType(Me("LogFileFolderV2"), String)
            End Get
            Set
                Me("LogFileFolderV2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DebugLevel() As String
            Get
                Return CType(Me("DebugLevel"), String)
            End Get
            Set
                Me("DebugLevel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ClearLogFile() As Boolean
            Get
                Return CType(Me("ClearLogFile"), Boolean)
            End Get
            Set
                Me("ClearLogFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FunctionCode() As String
            Get
                Return CType(Me("FunctionCode"), String)
            End Get
            Set
                Me("FunctionCode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Key() As String
            Get
                Return CType(Me("Key"), String)
            End Get
            Set
                Me("Key") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DefSepParas() As Boolean
            Get
                Return CType(Me("DefSepParas"), Boolean)
            End Get
            Set
                Me("DefSepParas") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property DefUseStyle() As Integer
            Get
                Return CType(Me("DefUseStyle"), Integer)
            End Get
            Set
                Me("DefUseStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DefAppendTopicID() As Boolean
            Get
                Return CType(Me("DefAppendTopicID"), Boolean)
            End Get
            Set
                Me("DefAppendTopicID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property DefAppendStyle() As Integer
            Get
                Return CType(Me("DefAppendStyle"), Integer)
            End Get
            Set
                Me("DefAppendStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DefUpdateNow() As Boolean
            Get
                Return CType(Me("DefUpdateNow"), Boolean)
            End Get
            Set
                Me("DefUpdateNow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DefExportImportFolder() As String
            Get
                Return CType(Me("DefExportImportFolder"), String)
            End Get
            Set
                Me("DefExportImportFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DefFavPanelEnabled() As Boolean
            Get
                Return CType(Me("DefFavPanelEnabled"), Boolean)
            End Get
            Set
                Me("DefFavPanelEnabled") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DefShowFavPanel() As Boolean
            Get
                Return CType(Me("DefShowFavPanel"), Boolean)
            End Get
            Set
                Me("DefShowFavPanel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DefEnableQuickInsertInEditor() As Boolean
            Get
                Return CType(Me("DefEnableQuickInsertInEditor"), Boolean)
            End Get
            Set
                Me("DefEnableQuickInsertInEditor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DefShowFoldersInContextMenu() As Boolean
            Get
                Return CType(Me("DefShowFoldersInContextMenu"), Boolean)
            End Get
            Set
                Me("DefShowFoldersInContextMenu") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DefNumberItemsInContextMenu() As Boolean
            Get
                Return CType(Me("DefNumberItemsInContextMenu"), Boolean)
            End Get
            Set
                Me("DefNumberItemsInContextMenu") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DefFavJSONFIle() As String
            Get
                Return CType(Me("DefFavJSONFIle"), String)
            End Get
            Set
                Me("DefFavJSONFIle") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.aitextraspi_reuse.My.MySettings
            Get
                Return Global.aitextraspi_reuse.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
