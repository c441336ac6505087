Imports Redemption

Public Class FTGlobals
    ''' <summary>
    ''' The file name that the default store's PST has on the drive: the name of its PST file,
    ''' or its display name plus ".pst" when it has no file (Exchange).
    ''' </summary>
    Public Shared Function GetDefaultPstName(ByVal session As RDOSession, ByVal pstFolder As String) As String
        Dim defaultStore As RDOStore = session.Stores.DefaultStore
        If defaultStore.StoreKind = TxStoreKind.skPstAnsi Or defaultStore.StoreKind = TxStoreKind.skPstUnicode Then
            Return IO.Path.GetFileName(CType(defaultStore, RDOPstStore).PstPath)
        End If
        Return defaultStore.Name & ".pst"
    End Function
End Class
