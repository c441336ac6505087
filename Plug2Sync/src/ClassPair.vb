''' <summary>
''' Holds one pairing of two items, a left and a right, each with its own entry ID, last-modified
''' time, subject, company name and private value, plus shared details: folder IDs, store ID,
''' message class, unread state and a filter hash. It has no logic of its own. Each property reads
''' or writes one backing field, so callers can fill it and read it back in any order. Only the
''' filter hash is set when the object is built, and every other field keeps its type default until
''' assigned.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class ClassPair

    Private _LeftEntryID As String

    Private _RightEntryID As String

    ''' <summary>
    ''' Stays at the Date default, DateTime.MinValue, until the property is set, so an unset
    ''' timestamp compares earlier than any real one.
    ''' </summary>
    Private _LeftLastModified As Date

    Private _RightLastModified As Date


    Private _LeftSubject As String
    Private _RightSubject As String
    Private _LeftCompanyName As String
    Private _RightCompanyName As String

    Private _PrivateLeft As Long
    Private _PrivateRight As Long

    Private _UnRead As Short


    Private _FolderID As Long

    ''' <summary>
    ''' Backing field for FilterHash. The constructor's parameter has the same name, which is why
    ''' the constructor assigns through Me.
    ''' </summary>
    Private filterHashValue As String
    Public Property FilterHash() As String
        Get
            Return filterHashValue
        End Get
        Set(ByVal value As String)
            filterHashValue = value
        End Set
    End Property


    Private _MessageClass As String
    Public Property MessageClass() As String
        Get
            Return _MessageClass
        End Get
        Set(ByVal Value As String)
            _MessageClass = Value
        End Set
    End Property

    Public Property UnRead() As Short
        Get
            Return _UnRead
        End Get
        Set(ByVal value As Short)
            _UnRead = value
        End Set
    End Property

    ''' <summary>
    ''' Declared without an As clause, so this property is Object, and the setter converts whatever
    ''' it gets to String when storing it.
    ''' </summary>
    Public Property LeftCompanyName()
        Get
            Return _LeftCompanyName
        End Get
        Set(ByVal Value)
            _LeftCompanyName = Value
        End Set
    End Property

    Public Property RightCompanyName()
        Get
            Return _RightCompanyName
        End Get
        Set(ByVal Value)
            _RightCompanyName = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object but backed by a Long, as are PrivateRight and FolderID: setting a value that
    ''' cannot convert, such as "abc", raises InvalidCastException, and the getter returns a boxed
    ''' Long.
    ''' </summary>
    Public Property PrivateLeft()
        Get
            Return _PrivateLeft
        End Get
        Set(ByVal Value)
            _PrivateLeft = Value
        End Set
    End Property
    Public Property PrivateRight()
        Get
            Return _PrivateRight
        End Get
        Set(ByVal Value)
            _PrivateRight = Value
        End Set
    End Property

    Public Property LeftEntryID() As String
        Get
            Return _LeftEntryID
        End Get
        Set(ByVal value As String)
            _LeftEntryID = value
        End Set
    End Property

    Public Property RightEntryID() As String
        Get
            Return _RightEntryID
        End Get
        Set(ByVal value As String)
            _RightEntryID = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime and Date are the same type in Visual Basic, so no conversion happens between this
    ''' property and its field.
    ''' </summary>
    Public Property LeftLastModified() As DateTime
        Get
            Return _LeftLastModified
        End Get
        Set(ByVal value As DateTime)
            _LeftLastModified = value
        End Set
    End Property

    Public Property RightLastModified() As DateTime
        Get
            Return _RightLastModified
        End Get
        Set(ByVal value As DateTime)
            _RightLastModified = value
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

    Public Property FolderID()
        Get
            Return _FolderID
        End Get
        Set(ByVal value)
            _FolderID = value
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

    Private _FolderLeftEntryID As String
    Private _FolderRightEntryID As String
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
    ''' Leaves entry IDs, subjects and the message class as Nothing and the numeric fields at zero,
    ''' so callers must assign them before reading.
    ''' </summary>
    Public Sub New(ByVal filterHashValue As String)
        MyBase.New()
        Me.filterHashValue = filterHashValue
    End Sub
End Class
