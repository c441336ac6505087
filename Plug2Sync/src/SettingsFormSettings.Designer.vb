<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsFormSettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsFormSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsFormSettings()),SettingsFormSettings)
    
    Public Shared ReadOnly Property [Default]() As SettingsFormSettings
        Get
            Return New SettingsFormSettings()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property UpdateManually() As Boolean
        Get
            Return CType(Me("UpdateManually"),Boolean)
        End Get
        Set
            Me("UpdateManually") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property UpdateHourly() As Boolean
        Get
            Return CType(Me("UpdateHourly"),Boolean)
        End Get
        Set
            Me("UpdateHourly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property UpdateDaily() As Boolean
        Get
            Return CType(Me("UpdateDaily"),Boolean)
        End Get
        Set
            Me("UpdateDaily") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property UdateWeekly() As Boolean
        Get
            Return CType(Me("UdateWeekly"),Boolean)
        End Get
        Set
            Me("UdateWeekly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property UpdateMonthly() As Boolean
        Get
            Return CType(Me("UpdateMonthly"),Boolean)
        End Get
        Set
            Me("UpdateMonthly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("2"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property SelectedTimeIndex() As Long
        Get
            Return CType(Me("SelectedTimeIndex"),Long)
        End Get
        Set
            Me("SelectedTimeIndex") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("900"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property EverySeconds() As Long
        Get
            Return CType(Me("EverySeconds"),Long)
        End Get
        Set
            Me("EverySeconds") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property EveryLeft() As Long
        Get
            Return CType(Me("EveryLeft"),Long)
        End Get
        Set
            Me("EveryLeft") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Time1Bool() As Boolean
        Get
            Return CType(Me("Time1Bool"),Boolean)
        End Get
        Set
            Me("Time1Bool") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Time2Bool() As Boolean
        Get
            Return CType(Me("Time2Bool"),Boolean)
        End Get
        Set
            Me("Time2Bool") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Time3Bool() As Boolean
        Get
            Return CType(Me("Time3Bool"),Boolean)
        End Get
        Set
            Me("Time3Bool") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 08:30:00"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Time1() As Date
        Get
            Return CType(Me("Time1"),Date)
        End Get
        Set
            Me("Time1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 13:00:00"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Time2() As Date
        Get
            Return CType(Me("Time2"),Date)
        End Get
        Set
            Me("Time2") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 17:00:00"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Time3() As Date
        Get
            Return CType(Me("Time3"),Date)
        End Get
        Set
            Me("Time3") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Sun() As Boolean
        Get
            Return CType(Me("Sun"),Boolean)
        End Get
        Set
            Me("Sun") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Mon() As Boolean
        Get
            Return CType(Me("Mon"),Boolean)
        End Get
        Set
            Me("Mon") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Tue() As Boolean
        Get
            Return CType(Me("Tue"),Boolean)
        End Get
        Set
            Me("Tue") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Thu() As Boolean
        Get
            Return CType(Me("Thu"),Boolean)
        End Get
        Set
            Me("Thu") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Fri() As Boolean
        Get
            Return CType(Me("Fri"),Boolean)
        End Get
        Set
            Me("Fri") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Sat() As Boolean
        Get
            Return CType(Me("Sat"),Boolean)
        End Get
        Set
            Me("Sat") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property Wed() As Boolean
        Get
            Return CType(Me("Wed"),Boolean)
        End Get
        Set
            Me("Wed") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 16:00:00"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property TimeMonth() As Date
        Get
            Return CType(Me("TimeMonth"),Date)
        End Get
        Set
            Me("TimeMonth") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property UpdateInstantly() As Boolean
        Get
            Return CType(Me("UpdateInstantly"),Boolean)
        End Get
        Set
            Me("UpdateInstantly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0"),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTMainSettingsProvider)),  _
     Global.System.Configuration.SettingsManageabilityAttribute(Global.System.Configuration.SettingsManageability.Roaming)>  _
    Public Property IfConflict() As Integer
        Get
            Return CType(Me("IfConflict"),Integer)
        End Get
        Set
            Me("IfConflict") = value
        End Set
    End Property
End Class
