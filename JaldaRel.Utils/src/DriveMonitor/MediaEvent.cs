using System.IO;

namespace JaldaRel.Utils.DriveMonitor
{
    public delegate void MediaWatcherEventHandler(object sender, DriveInfo driveInfo);

    /// <summary>Raises MediaChanged, off the UI thread, for each drive whose status changes while monitoring: mounted,
    /// unmounted, or remounted read-only or writable.</summary>
    public class MediaEvent
    {
        readonly DrivePoller poller;

        public event MediaWatcherEventHandler MediaChanged;

        public MediaEvent() => poller = new DrivePoller((driveInfo, was, now) => MediaChanged?.Invoke(this, driveInfo));

        public void Monitor() => poller.Start();

        public void StopMonitoring() => poller.Stop();
    }
}
