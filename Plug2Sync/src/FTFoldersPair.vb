' Plain data holder that pairs a left and a right entry ID within one store, and adds an integer
' folder ID and an item count. The constructor sets the four identifiers. Every property passes
' straight through to its backing field with no validation, so null or empty IDs are stored
' exactly as given.
Option Strict On
Public Class FTFoldersPair

    Public Sub New(ByVal StoreID As String, ByVal EntryIDLeft As String, ByVal EntryIDRight As String, ByVal FolderID As Integer)
        Me.StoreID = StoreID
        Me.EntryIDLeft = EntryIDLeft
        Me.EntryIDRight = EntryIDRight
        Me.FolderID = FolderID
    End Sub

    Private _EntryIDLeft As String
    Public Property EntryIDLeft() As String
        Get
            Return _EntryIDLeft
        End Get
        Set(ByVal value As String)
            _EntryIDLeft = value
        End Set
    End Property

    Private _EntryIDRight As String
    Public Property EntryIDRight() As String
        Get
            Return _EntryIDRight
        End Get
        Set(ByVal value As String)
            _EntryIDRight = value
        End Set
    End Property

    Private _StoreID As String
    Public Property StoreID() As String
        Get
            Return _StoreID
        End Get
        Set(ByVal value As String)
            _StoreID = value
        End Set
    End Property

    Private _FolderID As Integer
    Public Property FolderID() As Integer
        Get
            Return _FolderID
        End Get
        Set(ByVal value As Integer)
            _FolderID = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at zero because the constructor takes no count, so callers set it afterwards.
    ''' </summary>
    Private _ItemsCount As Integer = 0
    Public Property ItemsCount() As Integer
        Get
            Return _ItemsCount
        End Get
        Set(ByVal value As Integer)
            _ItemsCount = value
        End Set
    End Property
End Class
