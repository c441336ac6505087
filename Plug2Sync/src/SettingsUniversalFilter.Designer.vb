<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsUniversalFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Public Shared ReadOnly Property [Default]() As SettingsUniversalFilter
        Get
            Return New SettingsUniversalFilter()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTUniversalSettingsProvider))>  _
    Public Property SyncPrivate() As Boolean
        Get
            Return CType(Me("SyncPrivate"),Boolean)
        End Get
        Set
            Me("SyncPrivate") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTUniversalSettingsProvider))>  _
    Public Property SyncCatergoriesCheck() As Boolean
        Get
            Return CType(Me("SyncCatergoriesCheck"),Boolean)
        End Get
        Set
            Me("SyncCatergoriesCheck") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString x"& _ 
        "mlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3."& _ 
        "org/2001/XMLSchema"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"  <string>tmp</string>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"</ArrayOf"& _ 
        "String>"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTUniversalSettingsProvider))>  _
    Public Property SyncCetegoriesString() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("SyncCetegoriesString"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("SyncCetegoriesString") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("-1"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTUniversalSettingsProvider))>  _
    Public Property DefaultItemType() As String
        Get
            Return CType(Me("DefaultItemType"),String)
        End Get
        Set
            Me("DefaultItemType") = value
        End Set
    End Property
End Class
