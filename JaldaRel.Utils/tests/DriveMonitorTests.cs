/*
 * Each test gets its own 20 MB ext4 image in a fresh temp folder, because xUnit makes a new
 * instance per Fact. The image is loop-mounted on Root, and the tests check what FTDriveWatcher,
 * FTDrive and MediaEvent report. Events arrive on poller threads, so the tests collect them in
 * concurrent queues and poll those for up to ten seconds. Dispose unmounts the image and removes
 * the folder.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using JaldaRel.Utils.DriveMonitor;
using Xunit;

namespace JaldaRel.Utils.Tests
{
    /// <summary>Mounts small ext4 images with mount -o loop (needs root, as .ci/run runs).</summary>
    public class DriveMonitorTests : IDisposable
    {
        /// <summary>
        /// The "N" format gives 32 hex digits with no hyphens, so tests running side by side never
        /// share a folder or an image.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "dm-" + Guid.NewGuid().ToString("N"));
        string Root => Path.Combine(dir, "drive");

        public DriveMonitorTests()
        {
            Directory.CreateDirectory(Root);
            Run("truncate", $"-s 20M {dir}/img");
            Run("mkfs.ext4", $"-q {dir}/img");
        }

        public void Dispose()
        {
            // The exit code is ignored because a test may already have unmounted. Waiting ensures
            // the unmount has finished before the folder holding the mount point is deleted.
            Process.Start("umount", Root)?.WaitForExit();
            Directory.Delete(dir, true);
        }

        static void Run(string file, string args)
        {
            // Stderr is read before waiting so a full pipe cannot stall the tool. It is then shown
            // in the assertion message.
            var p = Process.Start(new ProcessStartInfo(file, args) { UseShellExecute = false, RedirectStandardError = true });
            var error = p.StandardError.ReadToEnd();
            p.WaitForExit();
            Assert.True(p.ExitCode == 0, $"This machine refused '{file} {args}': {error}");
        }

        /// <summary>
        /// The same command serves a first mount ("loop") and a remount such as "remount,ro" of the
        /// image on Root.
        /// </summary>
        void Mount(string options = "loop") => Run("mount", $"-o {options} {dir}/img {Root}");

        /// <summary>
        /// SpinUntil returns false after 10000 ms, and the assertion then fails with the name of
        /// what never happened.
        /// </summary>
        static void WaitFor(Func<bool> condition, string what) => Assert.True(SpinWait.SpinUntil(condition, 10000), "Timed out waiting: " + what);

        [Fact]
        public void MountedDriveIsReportedReadyAndListed_UnmountedIsReportedRemoved()
        {
            var events = new ConcurrentQueue<FTDriveWatcherEventArgs>();
            using (var watcher = new FTDriveWatcher(IntPtr.Zero))
            {
                watcher.DriveStateChanged += (s, e) => events.Enqueue(e);
                Mount();
                // FTDrive.GetDriveLetter gives the mount path, which is matched against Root to
                // ignore events from the host's other drives.
                WaitFor(() => events.Any(e => e.DriveState == FTDriveState.drive_ready && FTDrive.GetDriveLetter(e.DriveInfo) == Root), "drive_ready");
                var drive = watcher.GetDriveList().Single(d => d.DriveLetter == Root);
                Assert.True(drive.IsUsb);
                Assert.Equal(FTDriveReadinessStatus.ReadyWritable, drive.DriveStatus);

                watcher.SafeRemoveDrive(drive);
                WaitFor(() => events.Any(e => e.DriveState == FTDriveState.drive_removed && FTDrive.GetDriveLetter(e.DriveInfo) == Root), "drive_removed");
                Assert.DoesNotContain(watcher.GetDriveList(), d => d.DriveLetter == Root);
                // This FTDrive was taken while the image was mounted, yet it must now report
                // drive_isnt_ready.
                Assert.Equal(FTDriveReadinessStatus.drive_isnt_ready, drive.DriveStatus);
            }
        }

        [Fact]
        public void Plug2SyncIdIsKnownWhenTheDriveComesBack()
        {
            Mount();
            var drive = new FTDrive(new DriveInfo(Root));
            Assert.Null(drive.DrivePlug2SyncID);
            var id = Guid.NewGuid().ToString();
            drive.DrivePlug2SyncID = id;
            // InitializeDrive must persist the ID on the image itself, since the FTDrive made
            // after the remount has to read the same ID back.
            drive.InitializeDrive();
            Run("umount", Root);
            Mount();
            Assert.Equal(id, new FTDrive(new DriveInfo(Root)).DrivePlug2SyncID);
        }

        [Fact]
        public void MediaEventReportsADriveRemountedReadOnly()
        {
            // The image is mounted before monitoring starts, so the only change the poller can see
            // is the read-only remount. MediaEvent raises on any status change, whereas
            // FTDriveWatcher maps both sides of this remount to drive_ready.
            Mount();
            var changed = new ConcurrentQueue<DriveInfo>();
            var media = new MediaEvent();
            media.MediaChanged += (s, d) => changed.Enqueue(d);
            media.Monitor();
            try
            {
                Mount("remount,ro");
                WaitFor(() => changed.Any(d => FTDrive.GetDriveLetter(d) == Root), "MediaChanged");
                Assert.Equal(FTDriveReadinessStatus.device_drive_readonly, new FTDrive(new DriveInfo(Root)).DriveStatus);
            }
            finally { media.StopMonitoring(); }
        }
    }
}
