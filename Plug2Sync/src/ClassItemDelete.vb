''' <summary>
''' Holds the values for one deletion candidate: the deleted item's entry ID, the paired item and
''' folder entry IDs, the store ID, the subject, the company name and a filter hash. Checked and
''' FolderID are kept alongside them. All properties directly read and write backing fields with no
''' checks. The single constructor requires the filter hash.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClassItemDelete

    ''' <summary>
    ''' Every string field except filterHashValue starts as "", so those properties return an empty
    ''' string, never Nothing, until a caller stores Nothing in them.
    ''' </summary>
    Private _DeletedItemEntryID As String = ""
    Private _PairItemEntryID As String = ""
    Private _StoreID As String = ""
    Private _Subject As String = ""
    ''' <summary>
    ''' Reads as 0 until a caller assigns a folder ID.
    ''' </summary>
    Private _FolderID As Long
    Private _FolderEntryID As String = ""
    Private _PairFolderEntryID As String = ""
    Private _CompanyName As String = ""
    ''' <summary>
    ''' Starts True, so a new deletion entry counts as checked until a caller clears it.
    ''' </summary>
    Private _Checked As Boolean = True
    Private filterHashValue As String

    'FILTER
    Public Property FilterHash() As String
        Get
            Return filterHashValue
        End Get
        Set(ByVal value As String)
            filterHashValue = value
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return _Checked
        End Get
        Set(ByVal value As Boolean)
            _Checked = value
        End Set
    End Property

    Public Property DeletedItemEntryID() As String
        Get
            Return _DeletedItemEntryID
        End Get
        Set(ByVal value As String)
            _DeletedItemEntryID = value
        End Set
    End Property

    Public Property StoreID() As String
        Get
            Return _StoreID
        End Get
        Set(ByVal value As String)
            _StoreID = value
        End Set
    End Property

    Public Property PairItemEntryID() As String
        Get
            Return _PairItemEntryID
        End Get
        Set(ByVal value As String)
            _PairItemEntryID = value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return _Subject
        End Get
        Set(ByVal value As String)
            _Subject = value
        End Set
    End Property

    Public Property FolderID() As Long
        Get
            Return _FolderID
        End Get
        Set(ByVal value As Long)
            _FolderID = value
        End Set
    End Property

    Public Property FolderEntryID() As String
        Get
            Return _FolderEntryID
        End Get
        Set(ByVal value As String)
            _FolderEntryID = value
        End Set
    End Property

    Public Property PairFolderEntryID() As String
        Get
            Return _PairFolderEntryID
        End Get
        Set(ByVal value As String)
            _PairFolderEntryID = value
        End Set
    End Property

    ''' <summary>
    ''' There is no parameterless constructor; the parameter shadows the field, hence Me, and
    ''' Nothing is stored as given.
    ''' </summary>
    Public Sub New(ByVal filterHashValue As String)
        Me.filterHashValue = filterHashValue
    End Sub

End Class
