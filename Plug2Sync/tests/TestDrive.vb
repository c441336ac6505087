Imports System.Diagnostics
Imports JaldaRel.Utils.DriveMonitor

''' <summary>
''' A drive for the tests: a small ext4 image mounted with mount -o loop (as root, as .ci/run runs),
''' made the program's active drive with a new Plug2Sync ID. Dispose unmounts it.
''' </summary>
Public NotInheritable Class TestDrive
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "plug2sync-drive-" & Guid.NewGuid().ToString("N"))

    Public ReadOnly Property Root As String
    Public ReadOnly Property Drive As FTDrive

    Public Sub New()
        Root = Path.Combine(Folder, "drive")
        Directory.CreateDirectory(Root)
        Run("truncate", "-s 30M " & Folder & "/img")
        Run("mkfs.ext4", "-q " & Folder & "/img")
        Run("mount", "-o loop " & Folder & "/img " & Root)
        Drive = New FTDrive(New DriveInfo(Root))
        Drive.DrivePlug2SyncID = Guid.NewGuid().ToString()
        Drive.InitializeDrive()
        ActiveDrive = Drive
    End Sub

    Private Shared Sub Run(ByVal file As String, ByVal args As String)
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p As Process = Process.Start(info)
            Dim errorText As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, "This machine refused '" & file & " " & args & "': " & errorText)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If ActiveDrive Is Drive Then ActiveDrive = Nothing
        ' A store or watcher still open on the drive keeps it busy: detach it all the same
        Process.Start("umount", "-l " & Root).WaitForExit()
        Directory.Delete(Folder, True)
    End Sub

End Class
