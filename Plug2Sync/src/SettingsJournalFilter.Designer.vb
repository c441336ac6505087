<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsJournalFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsJournalFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsJournalFilter()),SettingsJournalFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsJournalFilter
        Get
            Return New SettingsJournalFilter()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTJournalSettingsProvider))>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTJournalSettingsProvider))>  _
    Public Property ExcludeOldItems() As Boolean
        Get
            Return CType(Me("ExcludeOldItems"),Boolean)
        End Get
        Set
            Me("ExcludeOldItems") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("2"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTJournalSettingsProvider))>  _
    Public Property ExludedItemsMonthCount() As Integer
        Get
            Return CType(Me("ExludedItemsMonthCount"),Integer)
        End Get
        Set
            Me("ExludedItemsMonthCount") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi"& _ 
        "=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/"& _ 
        "XMLSchema"" />"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTJournalSettingsProvider))>  _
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
     Global.System.Configuration.DefaultSettingValueAttribute("4"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTJournalSettingsProvider))>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTJournalSettingsProvider))>  _
    Public Property ExludeCategories() As Boolean
        Get
            Return CType(Me("ExludeCategories"),Boolean)
        End Get
        Set
            Me("ExludeCategories") = value
        End Set
    End Property
End Class
