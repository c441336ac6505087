''' <summary>
''' Declares eight settings providers that each inherit FTSettingsProvider and override only
''' GetAppSettingsFilename, so they differ solely in the literal file name they return: one for main
''' settings and one apiece for emails, calendars, contacts, journals, form deletion options, file
''' filters and custom folders.
''' </summary>
Public Class FTMainSettingsProvider
    Inherits FTSettingsProvider
    ''' <summary>
    ''' Uses no state and returns a literal with no directory part, so each provider reports the
    ''' same name on every call and changing the string changes only what the base class is handed.
    ''' </summary>
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Settings.config"
    End Function
End Class

Public Class FTEmailSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Emails.config"
    End Function
End Class

Public Class FTCalendarSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Calendars.config"
    End Function
End Class

Public Class FTContactSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Contacts.config"
    End Function
End Class

Public Class FTJournalSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Journals.config"
    End Function
End Class

Public Class FTFormDeletionOptionsSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "FormDeletionOptions.config"
    End Function
End Class

Public Class FTFileFiltersSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "FileFilters.config"
    End Function
End Class

Public Class FTCustomFoldersSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "FileFilters.config"
    End Function
End Class
