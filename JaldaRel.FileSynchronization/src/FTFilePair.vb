' Pairs two FileInfo objects under one folder ID; the constructor sets all three fields and each
' property reads or replaces one of them, with no check that the two files match.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class FTFilePair

    Private _FileInfo1 As System.IO.FileInfo
    Private _FileInfo2 As System.IO.FileInfo
    Private _FolderID As Long

    'filne information pair
    Public Sub New(ByVal _FileInfo1 As System.IO.FileInfo, ByVal _FileInfo2 As System.IO.FileInfo, ByVal _FolderID As Long)
        Me._FileInfo1 = _FileInfo1
        Me._FileInfo2 = _FileInfo2
        Me._FolderID = _FolderID
    End Sub

    'Gets or sets file information
    Public Property FileInfo1()
        Get
            Return _FileInfo1
        End Get
        Set(ByVal value)
            _FileInfo1 = value
        End Set
    End Property

    Public Property FileInfo2()
        Get
            Return _FileInfo2
        End Get
        Set(ByVal value)
            _FileInfo2 = value
        End Set
    End Property

    Public Property FolderID()
        Get
            Return _FolderID
        End Get
        Set(ByVal value)
            ' The property has no As clause, so value arrives as Object and is converted to Long
            ' on assignment, failing at run time if it cannot be.
            _FolderID = value
        End Set
    End Property
End Class
