<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsTaskFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsTaskFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsTaskFilter()),SettingsTaskFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsTaskFilter
        Get
            Return New SettingsTaskFilter()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTTaskSettingsProvider))>  _
    Public Property ExcludePrivateItems() As Boolean
        Get
            Return CType(Me("ExcludePrivateItems"),Boolean)
        End Get
        Set
            Me("ExcludePrivateItems") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTTaskSettingsProvider))>  _
    Public Property ExcludeCompleted() As Boolean
        Get
            Return CType(Me("ExcludeCompleted"),Boolean)
        End Get
        Set
            Me("ExcludeCompleted") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.or"& _ 
        "g/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTTaskSettingsProvider))>  _
    Public Property ExcludedCategories() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("ExcludedCategories"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("ExcludedCategories") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("3"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTTaskSettingsProvider))>  _
    Public Property DefaultItemType() As Integer
        Get
            Return CType(Me("DefaultItemType"),Integer)
        End Get
        Set
            Me("DefaultItemType") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTTaskSettingsProvider))>  _
    Public Property ExludeCategories() As Boolean
        Get
            Return CType(Me("ExludeCategories"),Boolean)
        End Get
        Set
            Me("ExludeCategories") = value
        End Set
    End Property
End Class
