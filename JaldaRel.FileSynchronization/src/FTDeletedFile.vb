Imports System.Runtime.InteropServices

''' <summary>
''' Hidden from COM clients.
''' </summary>
<ComVisible(False)> _
Public Class FTDeletedFile

    Private _FolderPath As String
    Private _FileName As String
    Private _FolderID As Long
    ''' <summary>
    ''' this variable is not stored in the database
    ''' it is intended to contain a temporary pair of a cuple for the merge result
    ''' </summary>
    ''' <remarks></remarks>
    Private secondFolderPathValue As String

    Public Sub New(ByVal _FileName As String, ByVal _FolderPath As String, ByVal _FolderID As Long)
        Me._FileName = _FileName
        Me._FolderPath = _FolderPath
        Me._FolderID = _FolderID
    End Sub

    ''' <summary>
    ''' Declared without a type, so callers receive Object.
    ''' </summary>
    Public Property FileName()
        Get
            Return _FileName
        End Get
        Set(ByVal value)
            _FileName = value
        End Set
    End Property
    
    Public Property FolderPath()
        Get
            Return _FolderPath
        End Get
        Set(ByVal value)
            _FolderPath = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object; a set value is converted to Long at run time, and non-numeric text throws
    ''' InvalidCastException.
    ''' </summary>
    Public Property FolderID()
        Get
            Return _FolderID
        End Get
        Set(ByVal value)
            _FolderID = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor leaves this Nothing until a merge result assigns it.
    ''' </summary>
    Public Property SecondFolderPath() As String
        Get
            Return secondFolderPathValue
        End Get
        Set(ByVal value As String)
            secondFolderPathValue = value
        End Set
    End Property

End Class
