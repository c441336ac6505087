<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsFormDeletionOptions
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsFormDeletionOptions = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsFormDeletionOptions()),SettingsFormDeletionOptions)
    
    Public Shared ReadOnly Property [Default]() As SettingsFormDeletionOptions
        Get
            Return New SettingsFormDeletionOptions()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFormDeletionOptionsSettingsProvider))>  _
    Public Property DeleteOnCurrent() As Boolean
        Get
            Return CType(Me("DeleteOnCurrent"),Boolean)
        End Get
        Set
            Me("DeleteOnCurrent") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFormDeletionOptionsSettingsProvider))>  _
    Public Property DeleteFilesPermanently() As Boolean
        Get
            Return CType(Me("DeleteFilesPermanently"),Boolean)
        End Get
        Set
            Me("DeleteFilesPermanently") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFormDeletionOptionsSettingsProvider))>  _
    Public Property LeaveOnCurrentComputer() As Boolean
        Get
            Return CType(Me("LeaveOnCurrentComputer"),Boolean)
        End Get
        Set
            Me("LeaveOnCurrentComputer") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFormDeletionOptionsSettingsProvider))>  _
    Public Property MoveToDeletedItems() As Boolean
        Get
            Return CType(Me("MoveToDeletedItems"),Boolean)
        End Get
        Set
            Me("MoveToDeletedItems") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFormDeletionOptionsSettingsProvider))>  _
    Public Property DeleteOnDrive() As Boolean
        Get
            Return CType(Me("DeleteOnDrive"),Boolean)
        End Get
        Set
            Me("DeleteOnDrive") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFormDeletionOptionsSettingsProvider))>  _
    Public Property LeaveOnDrive() As Boolean
        Get
            Return CType(Me("LeaveOnDrive"),Boolean)
        End Get
        Set
            Me("LeaveOnDrive") = value
        End Set
    End Property
End Class
