' Bundles a file's FileInfo with the folder path and folder ID it belongs to; the constructor
' fills all three fields and each property reads or replaces one of them.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class FTFile

    Private _FileInfo As System.IO.FileInfo
    Private _FolderPath As String
    Private _FolderID As Long

    Public Sub New(ByVal _FileInfo As System.IO.FileInfo, ByVal _FolderPath As String, ByVal _FolderID As Long)
        ' The parameters shadow the fields of the same name, so Me is needed to reach the fields.
        Me._FileInfo = _FileInfo
        Me._FolderPath = _FolderPath
        Me._FolderID = _FolderID
    End Sub

    'Gets or sets file information
    Public Property FileInfo()
        Get
            Return _FileInfo
        End Get
        Set(ByVal value)
            _FileInfo = value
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

    Public Property FolderID()
        Get
            Return _FolderID
        End Get
        Set(ByVal value)
            _FolderID = value
        End Set
    End Property
End Class
