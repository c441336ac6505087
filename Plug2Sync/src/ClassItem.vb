''' <summary>
''' Holds the values for one item that has a left and a right side: subjects, company names, folder
''' entry IDs and a paired entry ID. It also carries a filter hash, a Checked flag and a numeric
''' tag. The properties simply read and write backing fields. There are two exceptions: Categories
''' casts its value to an object array, and Sensitivity converts any value to a Long. The only
''' constructor requires the filter hash, so every instance is created with one.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClassItem

    ''' <summary>
    ''' These seven strings start as "" so reads return an empty string before assignment, while
    ''' _FolderLeftEntryID, _FolderRightEntryID and _MessageClass stay Nothing until set.
    ''' </summary>
    Private _EntryID As String = ""
    Private _StoreID As String = ""
    Private _PairEntryID As String = ""
    Private _LeftSubject As String = ""
    Private _RightSubject As String = ""
    Private _LeftCompanyName As String = ""
    Private _RightCompanyName As String = ""

    Private _Sensitivity As Long
    Private _Categories() As Object
    ''' <summary>
    ''' Reads as DateTime.MinValue until assigned; _FolderID, _UnRead and _Tag likewise start at 0.
    ''' </summary>
    Private _LastModified As DateTime

    Private _FolderID As Long
    Private _FolderLeftEntryID As String
    Private _FolderRightEntryID As String

    Private _UnRead As Int16
    ''' <summary>
    ''' Starts True, so an item counts as checked unless a caller clears it.
    ''' </summary>
    Private _Checked As Boolean = True
    Private _Tag As Int16
    Private filterHashValue As String
    Private _MessageClass As String

    'FILTER
    Public Property FilterHash() As String
        Get
            Return filterHashValue
        End Get
        Set(ByVal value As String)
            filterHashValue = value
        End Set
    End Property

    Public Property UnRead() As Int16
        Get
            Return _UnRead
        End Get
        Set(ByVal value As Int16)
            _UnRead = value
        End Set
    End Property

    Public Property LeftCompanyName() As String
        Get
            Return _LeftCompanyName
        End Get
        Set(ByVal value As String)
            _LeftCompanyName = value
        End Set
    End Property

    Public Property RightCompanyName() As String
        Get
            Return _RightCompanyName
        End Get
        Set(ByVal value As String)
            _RightCompanyName = value
        End Set
    End Property

    Public Property MessageClass() As String
        Get
            Return _MessageClass
        End Get
        Set(ByVal value As String)
            _MessageClass = value
        End Set
    End Property

    Public Property Categories() As Object
        Get
            ' Returns the stored array typed as Object, so callers must cast it back to index it.
            Return _Categories
        End Get
        Set(ByVal value As Object)
            ' DirectCast accepts Nothing or any array of reference-type elements; a String()
            ' passes through array covariance. An Integer() or a single string throws
            ' InvalidCastException.
            _Categories = DirectCast(value, Object())
        End Set
    End Property

    Public Property Sensitivity() As Object
        Get
            ' Returns the stored Long boxed as Object, not the object originally assigned.
            Return _Sensitivity
        End Get
        Set(ByVal value As Object)
            ' The Object is converted implicitly to Long: "3" is stored as 3 and Nothing as 0. A
            ' non-numeric string throws InvalidCastException.
            _Sensitivity = value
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

    Public Property Tag() As Int16
        Get
            Return _Tag
        End Get
        Set(ByVal value As Int16)
            _Tag = value
        End Set
    End Property

    Public Property EntryID() As String
        Get
            Return _EntryID
        End Get
        Set(ByVal value As String)
            _EntryID = value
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

    Public Property PairEntryID() As String
        Get
            Return _PairEntryID
        End Get
        Set(ByVal value As String)
            _PairEntryID = value
        End Set
    End Property

    Public Property LeftSubject() As String
        Get
            Return _LeftSubject
        End Get
        Set(ByVal value As String)
            _LeftSubject = value
        End Set
    End Property

    Public Property RightSubject() As String
        Get
            Return _RightSubject
        End Get
        Set(ByVal value As String)
            _RightSubject = value
        End Set
    End Property

    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal value As DateTime)
            _LastModified = value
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

    Public Property FolderLeftEntryID() As String
        Get
            Return _FolderLeftEntryID
        End Get
        Set(ByVal value As String)
            _FolderLeftEntryID = value
        End Set
    End Property

    Public Property FolderRightEntryID() As String
        Get
            Return _FolderRightEntryID
        End Get
        Set(ByVal value As String)
            _FolderRightEntryID = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter shadows the field, hence Me; passing Nothing leaves FilterHash as Nothing.
    ''' </summary>
    Public Sub New(ByVal filterHashValue As String)
        Me.filterHashValue = filterHashValue
    End Sub

End Class
