''' <summary>
''' Integer codes naming the data categories a sync covers, from zero to six.
''' </summary>
Public Enum FTSyncDataType As Integer
    sync_data_outlook = 0
    sync_data_docs = 1
    sync_data_favs = 2
    sync_data_pics = 3
    sync_data_music = 4
    sync_data_video = 5
    sync_data_other = 6
End Enum
