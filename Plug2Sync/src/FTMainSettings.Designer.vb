Option Strict On
Option Explicit On


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")> _
Partial Friend NotInheritable Class FTMainSettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As FTMainSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New FTMainSettings), FTMainSettings)

    Public Shared ReadOnly Property [Default]() As FTMainSettings
        Get
            Return New FTMainSettings
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property Outlook() As Boolean
        Get
            Return CType(Me("Outlook"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("Outlook") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property MyDocuments() As Boolean
        Get
            Return CType(Me("MyDocuments"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("MyDocuments") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property MyFavorites() As Boolean
        Get
            Return CType(Me("MyFavorites"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("MyFavorites") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property MyPictures() As Boolean
        Get
            Return CType(Me("MyPictures"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("MyPictures") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property MyMusic() As Boolean
        Get
            Return CType(Me("MyMusic"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("MyMusic") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property MyVideos() As Boolean
        Get
            Return CType(Me("MyVideos"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("MyVideos") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property OtherFolders() As Boolean
        Get
            Return CType(Me("OtherFolders"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("OtherFolders") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property IconVisible() As Boolean
        Get
            Return CType(Me("IconVisible"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("IconVisible") = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Plug2Sync.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property ShowDeletionWarning() As Boolean
        Get
            Return CType(Me("ShowDeletionWarning"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("ShowDeletionWarning") = value
        End Set
    End Property
End Class
