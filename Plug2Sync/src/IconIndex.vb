''' <summary>
''' Tray icons: passed to ClassIconTray.SetIcon (1 animates) and to GetSyncIcon (1 is "not connected").
''' </summary>
Public Enum IconIndex As Integer
    Disconnected = 0
    Syncing = 1
    NoDrive = 1
End Enum
