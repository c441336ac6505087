' Bundles two entry IDs, a folder path and optional store details into one object; the constructor
' fills every property, and all of them stay writable afterwards.
Option Strict On
Public Class FTNodeTag
    Public Property LeftEntryID As String
    Public Property RightEntryID As String
    Public Property FolderPath As String
    Public Property StoreCreated As Boolean
    Public Property StorePath As String

    ''' <summary>
    ''' Omitted optional arguments leave StoreCreated False and StorePath empty; no argument is
    ''' checked, so Nothing is stored as given.
    ''' </summary>
    Public Sub New(ByVal _LeftEntryID As String, ByVal _RightEntryID As String, ByVal _FolderPath As String, Optional ByVal _StoreCreated As Boolean = False, Optional ByVal _StorePath As String = "")
        Me.LeftEntryID = _LeftEntryID
        Me.RightEntryID = _RightEntryID
        Me.FolderPath = _FolderPath
        Me.StoreCreated = _StoreCreated
        Me.StorePath = _StorePath
    End Sub

End Class
