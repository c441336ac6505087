''' <summary>
''' The side of a store pair a sync starts from; FTOutlookSynchronization.Sync stores it as the pair's SyncType.
''' </summary>
Public Class CDOOutlookSync
    Public Enum StorePosition As Integer
        Left = 0
        Right = 1
    End Enum
End Class
