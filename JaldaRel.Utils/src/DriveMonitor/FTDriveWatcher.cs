/*
 * Turns a DrivePoller's readings into FTDriveState events. The poller starts in the constructor
 * and calls Changed with a drive's old and new readiness. StateOf folds each of these into a
 * coarser state, and only a difference reaches DriveStateChanged. WndProc and SafeRemoveDrive
 * raise nothing themselves; they only ask for an early poll. Dispose stops polling.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace JaldaRel.Utils.DriveMonitor
{
    public enum FTDriveState
    {
        drive_ready, drive_ready_waiting, drive_read_only, drive_updating, drive_removed,
        /// <summary>
        /// These are aliases holding the same values as drive_ready and drive_removed, so each
        /// compares equal to its pair and a switch cannot list both.
        /// </summary>
        Connected = drive_ready, Disconnected = drive_removed,
    }

    public class FTDriveWatcherEventArgs : EventArgs
    {
        public FTDriveWatcherEventArgs(FTDriveState state, DriveInfo driveInfo) { DriveState = state; DriveInfo = driveInfo; }
        public FTDriveState DriveState { get; }
        public DriveInfo DriveInfo { get; }
    }

    /// <summary>
    /// Lists the drives and raises DriveStateChanged, off the UI thread, when one comes or goes. Windows reports drives
    /// to the window by WM_DEVICECHANGE; this host sends no such message, so the watcher polls the mounts itself.
    /// </summary>
    public class FTDriveWatcher : IDisposable
    {
        const int WM_DEVICECHANGE = 0x219;
        readonly DrivePoller poller;

        public event EventHandler<FTDriveWatcherEventArgs> DriveStateChanged;

        public FTDriveWatcher(IntPtr hwnd)
        {
            // Polling begins here, so any change seen before a handler subscribes to
            // DriveStateChanged is raised to nobody and is lost.
            poller = new DrivePoller(Changed);
            poller.Start();
        }

        public FTDrive[] GetDriveList() => FTDrive.Snapshot().Values.Select(d => new FTDrive(d.Key)).ToArray();

        public void WndProc(ref Message m)
        {
            if (m.Msg == WM_DEVICECHANGE) poller.PollSoon();
        }

        /// <summary>Unmounts the drive; throws with umount's message when it cannot.</summary>
        public void SafeRemoveDrive(FTDrive drive)
        {
            using (var p = Process.Start(new ProcessStartInfo("umount", "\"" + drive.DriveLetter + "\"") { UseShellExecute = false, RedirectStandardError = true }))
            {
                // Stderr is read to the end before waiting, so umount cannot block on a full pipe.
                // A nonzero exit throws before PollSoon is reached.
                var error = p.StandardError.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new IOException(error.Trim());
            }
            poller.PollSoon();
        }

        public void Dispose() => poller.Stop();

        void Changed(DriveInfo driveInfo, FTDriveReadinessStatus was, FTDriveReadinessStatus now)
        {
            var state = StateOf(now, driveInfo);
            // An event is raised only when the mapped state differs. Remounting a fixed drive from
            // ReadyWritable to device_drive_readonly maps both sides to drive_ready, so nothing is
            // raised. A CD-ROM's other statuses all map to drive_read_only.
            if (state != StateOf(was, driveInfo)) DriveStateChanged?.Invoke(this, new FTDriveWatcherEventArgs(state, driveInfo));
        }

        static FTDriveState StateOf(FTDriveReadinessStatus status, DriveInfo driveInfo) =>
            status == FTDriveReadinessStatus.NotPresent ? FTDriveState.drive_removed
            : status == FTDriveReadinessStatus.device_drive_connected ? FTDriveState.drive_ready_waiting
            : driveInfo.DriveType == DriveType.CDRom ? FTDriveState.drive_read_only : FTDriveState.drive_ready;
    }
}
