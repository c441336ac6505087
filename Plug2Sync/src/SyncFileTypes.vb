''' <summary>
''' The DirType of the custom folders kept in the drive database: the FTSpecialFolders value.
''' </summary>
Public Enum SyncFileTypes As Integer
    sync_type_other = 7
End Enum
