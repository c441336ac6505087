''' <summary>
''' Module-level Collection slots for new, modified and deleted files and deleted folders on the
''' left and right sides, plus new pairs; nothing here creates them, so each stays Nothing until
''' assigned.
''' </summary>
Public Module FTFileCollections
#Region " Global Data Members "
    Public NewFilesLeft As Collection
    Public NewFilesRight As Collection
    Public ModifiedFilesLeft As Collection
    Public ModifiedFilesRight As Collection
    Public NewPairs As Collection
    Public DeletesFilesLeft As Collection
    Public DeletesFilesRight As Collection
    Public DeletedDirsLeft As Collection
    Public DeletedDirsRight As Collection
#End Region
End Module
