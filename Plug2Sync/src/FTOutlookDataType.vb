''' <summary>
''' Outlook item types as GetFilterSettings reads them: the folders' default item types.
''' </summary>
Public Enum FTOutlookDataType As Integer
    outlook_items_mail = 0
    outlook_items_calendar = 1
    outlook_items_contacts = 2
    outlook_items_tasks = 3
    outlook_items_journal = 4
End Enum
