Option Strict On
Option Explicit On


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsContactFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsContactFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsContactFilter()),SettingsContactFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsContactFilter
        Get
            Return New SettingsContactFilter()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTContactSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTContactSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"""& _ 
        " xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTContactSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTContactSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ExludeCategories() As Boolean
        Get
            Return CType(Me("ExludeCategories"),Boolean)
        End Get
        Set
            Me("ExludeCategories") = value
        End Set
    End Property
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsEmailFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsEmailFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsEmailFilter()),SettingsEmailFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsEmailFilter
        Get
            Return New SettingsEmailFilter()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTEmailSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTEmailSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTEmailSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"""& _ 
        " xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTEmailSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTEmailSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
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
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTEmailSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ExludeCategories() As Boolean
        Get
            Return CType(Me("ExludeCategories"),Boolean)
        End Get
        Set
            Me("ExludeCategories") = value
        End Set
    End Property
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsFileFilters
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsFileFilters = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsFileFilters()),SettingsFileFilters)
    
    Public Shared ReadOnly Property [Default]() As SettingsFileFilters
        Get
            Return New SettingsFileFilters()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property MyDocsSyncPeriod() As Integer
        Get
            Return CType(Me("MyDocsSyncPeriod"),Integer)
        End Get
        Set
            Me("MyDocsSyncPeriod") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MyDocsSkipMediaFiles() As Boolean
        Get
            Return CType(Me("MyDocsSkipMediaFiles"),Boolean)
        End Get
        Set
            Me("MyDocsSkipMediaFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyDocsSkipLargeFiles() As Boolean
        Get
            Return CType(Me("MyDocsSkipLargeFiles"),Boolean)
        End Get
        Set
            Me("MyDocsSkipLargeFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
    Public Property MyDocsSkipFilesSize() As String
        Get
            Return CType(Me("MyDocsSkipFilesSize"),String)
        End Get
        Set
            Me("MyDocsSkipFilesSize") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property MyDocsSkipFileSizeUnits() As Integer
        Get
            Return CType(Me("MyDocsSkipFileSizeUnits"),Integer)
        End Get
        Set
            Me("MyDocsSkipFileSizeUnits") = value
        End Set
    End Property
    
    Public ReadOnly Property IsFilterEnabled(ByVal DataType As Global.JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders) As Boolean
        Get
            Dim enabled As Boolean = False
            
            Select Case DataType
                Case Global.JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyDocuments
                    If Me.MyDocsSkipMediaFiles = True Then enabled = True
                    If Me.MyDocsSyncPeriod > 0 Then enabled = True
                    If Me.MyDocsSkipLargeFiles = True Then enabled = True
                    
                Case Global.JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyMusic
                    If Me.MyMusSkipMediaFiles = True Then enabled = True
                    If Me.MyMusSyncPeriod > 0 Then enabled = True
                    If Me.MyMusSkipLargeFiles = True Then enabled = True
                    
                Case Global.JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyPictures
                    If Me.MyPicsSkipMediaFiles = True Then enabled = True
                    If Me.MyPicsSyncPeriod > 0 Then enabled = True
                    If Me.MyPicsSkipLargeFiles = True Then enabled = True
                    
                Case Global.JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyVideos
                    If Me.MyVidsSkipMediaFiles = True Then enabled = True
                    If Me.MyVidsSyncPeriod > 0 Then enabled = True
                    If Me.MyVidsSkipLargeFiles = True Then enabled = True
                    
                Case Global.JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other
                    If Me.OtherSkipMediaFiles = True Then enabled = True
                    If Me.OtherSyncPeriod > 0 Then enabled = True
                    If Me.OtherSkipLargeFiles = True Then enabled = True
                    If Me.OtherIgnoreSystem = True Then enabled = True
                    
            End Select
            
            Return enabled
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property MyPicsSyncPeriod() As Integer
        Get
            Return CType(Me("MyPicsSyncPeriod"),Integer)
        End Get
        Set
            Me("MyPicsSyncPeriod") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyPicsSkipLargeFiles() As Boolean
        Get
            Return CType(Me("MyPicsSkipLargeFiles"),Boolean)
        End Get
        Set
            Me("MyPicsSkipLargeFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
    Public Property MyPicsSkipFilesSize() As String
        Get
            Return CType(Me("MyPicsSkipFilesSize"),String)
        End Get
        Set
            Me("MyPicsSkipFilesSize") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property MyPicsSkipFileSizeUnits() As Integer
        Get
            Return CType(Me("MyPicsSkipFileSizeUnits"),Integer)
        End Get
        Set
            Me("MyPicsSkipFileSizeUnits") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property MyMusSyncPeriod() As Integer
        Get
            Return CType(Me("MyMusSyncPeriod"),Integer)
        End Get
        Set
            Me("MyMusSyncPeriod") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyMusSkipLargeFiles() As Boolean
        Get
            Return CType(Me("MyMusSkipLargeFiles"),Boolean)
        End Get
        Set
            Me("MyMusSkipLargeFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
    Public Property MyMusSkipFilesSize() As String
        Get
            Return CType(Me("MyMusSkipFilesSize"),String)
        End Get
        Set
            Me("MyMusSkipFilesSize") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property MyMusSkipFileSizeUnits() As Integer
        Get
            Return CType(Me("MyMusSkipFileSizeUnits"),Integer)
        End Get
        Set
            Me("MyMusSkipFileSizeUnits") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property MyVidsSyncPeriod() As Integer
        Get
            Return CType(Me("MyVidsSyncPeriod"),Integer)
        End Get
        Set
            Me("MyVidsSyncPeriod") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyVidsSkipLargeFiles() As Boolean
        Get
            Return CType(Me("MyVidsSkipLargeFiles"),Boolean)
        End Get
        Set
            Me("MyVidsSkipLargeFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
    Public Property MyVidsSkipFilesSize() As String
        Get
            Return CType(Me("MyVidsSkipFilesSize"),String)
        End Get
        Set
            Me("MyVidsSkipFilesSize") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property MyVidsSkipFileSizeUnits() As Integer
        Get
            Return CType(Me("MyVidsSkipFileSizeUnits"),Integer)
        End Get
        Set
            Me("MyVidsSkipFileSizeUnits") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property OtherSyncPeriod() As Integer
        Get
            Return CType(Me("OtherSyncPeriod"),Integer)
        End Get
        Set
            Me("OtherSyncPeriod") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property OtherSkipMediaFiles() As Boolean
        Get
            Return CType(Me("OtherSkipMediaFiles"),Boolean)
        End Get
        Set
            Me("OtherSkipMediaFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property OtherSkipLargeFiles() As Boolean
        Get
            Return CType(Me("OtherSkipLargeFiles"),Boolean)
        End Get
        Set
            Me("OtherSkipLargeFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
    Public Property OtherSkipFilesSize() As String
        Get
            Return CType(Me("OtherSkipFilesSize"),String)
        End Get
        Set
            Me("OtherSkipFilesSize") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property OtherSkipFileSizeUnits() As Integer
        Get
            Return CType(Me("OtherSkipFileSizeUnits"),Integer)
        End Get
        Set
            Me("OtherSkipFileSizeUnits") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property OtherIgnoreSystem() As Boolean
        Get
            Return CType(Me("OtherIgnoreSystem"),Boolean)
        End Get
        Set
            Me("OtherIgnoreSystem") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MyDocsIgnoreSystem() As Boolean
        Get
            Return CType(Me("MyDocsIgnoreSystem"),Boolean)
        End Get
        Set
            Me("MyDocsIgnoreSystem") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MyPicsIgnoreSystem() As Boolean
        Get
            Return CType(Me("MyPicsIgnoreSystem"),Boolean)
        End Get
        Set
            Me("MyPicsIgnoreSystem") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MyMusIgnoreSystem() As Boolean
        Get
            Return CType(Me("MyMusIgnoreSystem"),Boolean)
        End Get
        Set
            Me("MyMusIgnoreSystem") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MyVidsIgnoreSystem() As Boolean
        Get
            Return CType(Me("MyVidsIgnoreSystem"),Boolean)
        End Get
        Set
            Me("MyVidsIgnoreSystem") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyPicsSkipMediaFiles() As Boolean
        Get
            Return CType(Me("MyPicsSkipMediaFiles"),Boolean)
        End Get
        Set
            Me("MyPicsSkipMediaFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyVidsSkipMediaFiles() As Boolean
        Get
            Return CType(Me("MyVidsSkipMediaFiles"),Boolean)
        End Get
        Set
            Me("MyVidsSkipMediaFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTFileFiltersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MyMusSkipMediaFiles() As Boolean
        Get
            Return CType(Me("MyMusSkipMediaFiles"),Boolean)
        End Get
        Set
            Me("MyMusSkipMediaFiles") = value
        End Set
    End Property
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class SettingsFormCustomFolders
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsFormCustomFolders = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsFormCustomFolders()),SettingsFormCustomFolders)
    
    Public Shared ReadOnly Property [Default]() As SettingsFormCustomFolders
        Get
            Return New SettingsFormCustomFolders()
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTCustomFoldersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MyDocsPath() As String
        Get
            Return CType(Me("MyDocsPath"),String)
        End Get
        Set
            Me("MyDocsPath") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTCustomFoldersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MyVideosPath() As String
        Get
            Return CType(Me("MyVideosPath"),String)
        End Get
        Set
            Me("MyVideosPath") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTCustomFoldersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MyMusicPath() As String
        Get
            Return CType(Me("MyMusicPath"),String)
        End Get
        Set
            Me("MyMusicPath") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTCustomFoldersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MyPicsPath() As String
        Get
            Return CType(Me("MyPicsPath"),String)
        End Get
        Set
            Me("MyPicsPath") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTCustomFoldersSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MyOtherFoldersPath() As String
        Get
            Return CType(Me("MyOtherFoldersPath"),String)
        End Get
        Set
            Me("MyOtherFoldersPath") = value
        End Set
    End Property
End Class
