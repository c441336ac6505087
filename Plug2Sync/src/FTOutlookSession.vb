Imports Redemption

Public Class FTOutlookSession
    ''' <summary>
    ''' Opens the PST file at path in the session, creating the file when it is missing, and
    ''' returns its store. A missing display name keeps the store's own name.
    ''' </summary>
    Public Shared Function LogonPSTStore(ByVal session As RDOSession, ByVal path As String, ByVal displayName As String, ByVal password As String, ByVal encrypt As Boolean) As RDOStore
        Return session.LogonPstStore(path, 1, displayName, password, IIf(encrypt, 1, 0))
    End Function
End Class
