''' <summary>
''' Wraps the mpr.dll call that attaches a UNC share before files on it are used.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class ClassNetworkConnection


    ''' <summary>
    ''' Field order and types mirror the native NETRESOURCE layout; reordering or retyping a field
    ''' shifts what the API reads.
    ''' </summary>
    Public Structure NETRESOURCE
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure

    'API Function dichiarata per condividere il parametro struttura netresource
    Declare Function WNetAddConnection2 Lib "mpr.dll" Alias "WNetAddConnection2A" _
     (ByRef lpNetResource As NETRESOURCE, ByVal lpPassword As String,
    ByVal lpUserName As String, ByVal dwFlags As Integer) As Integer

    'codici Errore della WNetAddConnection2. Tradotti in Vb.net da quelli di msdn windows (codice in C++)
    Public Const NO_ERROR = 0

    Public Const CONNECT_UPDATE_PROFILE = &H1

    'Ask password if it needed
    Public Const CONNECT_INTERACTIVE = &H8

    'Always ask for password
    Public Const CONNECT_PROMPT = &H10

    'connessione non libera (enumeraz), redirected drive
    Public Const CONNECT_REDIRECT = &H80

    Public Const CONNECT_COMMANDLINE = &H800

    'If the user chooses the Remember Password checkbox in the Password Required dialog in the User interface, the password will be remembered after the reboot.
    Public Const CONNECT_CMD_SAVECRED = &H1000

    'tipo risorse
    Public Const RESOURCETYPE_DISK = &H1

    Public Const RESOURCETYPE_PRINT = &H2

    Public Const RESOURCETYPE_ANY = &H0

    'connessioni che devono ritornare all'inquiry (enumeraz)
    'connesse correntemente(raggruppa tutte le connessioni di default enumeraz 
    'dwScope
    Public Const RESOURCE_CONNECTED = &H1

    Public Const RESOURCE_REMEMBERED = &H3

    'enumera tutte le risorse disponibili 
    Public Const RESOURCE_GLOBALNET = &H2

    'Display Adrr (enumeraz)
    Public Const RESOURCEDISPLAYTYPE_DOMAIN = 1

    Public Const RESOURCEDISPLAYTYPE_GENERIC = 0

    Public Const RESOURCEDISPLAYTYPE_SERVER = 2

    Public Const RESOURCEDISPLAYTYPE_SHARE = 3

    'Resource Usage (enumeraz)
    Public Const RESOURCEUSAGE_CONNECTABLE = &H1

    Public Const RESOURCEUSAGE_CONTAINER = &H2

    'Winerror.h 
    Public Const ERROR_ACCESS_DENIED As Long = 5
    Public Const ERROR_ALREADY_ASSIGNED As Long = 85
    Public Const ERROR_BAD_DEV_TYPE As Long = 66
    Public Const ERROR_BAD_DEVICE As Long = 1200
    Public Const ERROR_BAD_NET_NAME As Long = 67
    Public Const ERROR_BAD_PROFILE As Long = 1206
    Public Const ERROR_BAD_PROVIDER As Long = 1204
    Public Const ERROR_BUSY As Long = 170
    Public Const ERROR_CANCELLED As Long = 1223
    Public Const ERROR_CANNOT_OPEN_PROFILE As Long = 1205
    Public Const ERROR_DEVICE_ALREADY_REMEMBERED As Long = 1202
    Public Const ERROR_EXTENDED_ERROR As Long = 1208
    Public Const ERROR_INVALID_PASSWORD As Long = 86
    Public Const ERROR_NO_NET_OR_BAD_PATH As Long = 1203

    ''' <summary>
    ''' All errors are logged and not raised, including a Nothing path, so the caller gets no
    ''' result.
    ''' </summary>
    Public Sub ConnectNetwork(ByVal NetworkPath As String)
        Try
            ' Drops the last path component, so "\\srv\data\a.pst" becomes "\\srv\data". An index
            ' of 2 or less leaves the path whole.
            Dim lastSeparatorIndex As Integer = NetworkPath.LastIndexOf("\")
            If lastSeparatorIndex > 2 Then
                NetworkPath = NetworkPath.Substring(0, lastSeparatorIndex)
            End If

            Dim nr As NETRESOURCE
            ' Clears every field, so lpComment and lpProvider are null and the system picks the
            ' provider.
            nr = Nothing
            nr.lpRemoteName = NetworkPath
            nr.dwDisplayType = RESOURCEDISPLAYTYPE_GENERIC
            nr.dwUsage = 0
            nr.dwScope = 0
            nr.lpLocalName = Nothing
            Dim Password As String = Nothing
            Dim UserName As String = Nothing
            nr.dwType = RESOURCETYPE_ANY
            Dim res As Integer
            ' Null user and password try the current logon credentials first, with no prompt.
            res = WNetAddConnection2(nr, Password, UserName, CONNECT_UPDATE_PROFILE)

            If res <> NO_ERROR Then
                ' 8 + &H1000 = &H1008. The flags share no bits, so + acts as Or. This retry lets
                ' Windows show the credential dialog and keep a remembered password.
                res = WNetAddConnection2(nr, Password, UserName, CONNECT_INTERACTIVE + CONNECT_CMD_SAVECRED)
            End If

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

End Class
