''' <summary>
''' Holds one folder pairing's settings in memory (an ID, two root paths, a sync type code and a
''' last sync time), which the constructor sets together and Object-typed properties expose.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FTFolder
    Private _FolderID As Long
    Private _RootPath1 As String
    Private _RootPath2 As String
    Private _SyncType As Integer
    Private _LastSyncTime As Date
    Public Sub New(ByVal _FolderID As Long, ByVal _RootPath1 As String, ByVal _RootPath As String, ByVal _SyncType As Integer, ByVal _LastSyncTime As Date)
        Me._FolderID = _FolderID
        Me._RootPath1 = _RootPath1
        ' The third parameter is named _RootPath, so it does not shadow the field _RootPath2, and
        ' no Me qualifier is needed.
        _RootPath2 = _RootPath
        Me._SyncType = _SyncType
        Me._LastSyncTime = _LastSyncTime
    End Sub

    ''' <summary>
    ''' This property has no declared type, so it passes Object values. The setter's CLng throws
    ''' InvalidCastException for unconvertible input such as "abc".
    ''' </summary>
    Public Property FolderID()
        Get
            Return _FolderID
        End Get
        Set(ByVal value)
            _FolderID = CLng(value)
        End Set
    End Property

    Public Property RootPath1()
        Get
            Return _RootPath1
        End Get
        Set(ByVal value)
            _RootPath1 = CStr(value)
        End Set
    End Property
    Public Property RootPath2()
        Get
            Return _RootPath2
        End Get
        Set(ByVal value)
            _RootPath2 = CStr(value)
        End Set
    End Property

    Public Property SyncType()
        Get
            Return _SyncType
        End Get
        Set(ByVal value)
            _SyncType = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' CDate accepts a Date or a parsable date string; other values throw on assignment.
    ''' </summary>
    Public Property LastSyncTime()
        Get
            Return _LastSyncTime
        End Get
        Set(ByVal value)
            _LastSyncTime = CDate(value)
        End Set
    End Property
End Class
