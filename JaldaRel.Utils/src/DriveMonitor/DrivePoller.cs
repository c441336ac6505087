/*
 * Keeps a map from each drive root to its DriveInfo and status. On a thread-pool timer that fires
 * every second, it replaces the map with a fresh FTDrive.Snapshot and calls changed for every root
 * whose status differs between the old and new maps. A root found in only one map compares against
 * the default status NotPresent, so an arriving drive reports NotPresent to its new status and a
 * leaving drive the reverse. Start must run before any poll.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using JaldaRel.Log;

namespace JaldaRel.Utils.DriveMonitor
{
    /// <summary>Polls the mounted drives every second, off the UI thread, and reports each drive whose status changed
    /// (a drive that came or went changes from or to NotPresent).</summary>
    internal sealed class DrivePoller
    {
        readonly Action<DriveInfo, FTDriveReadinessStatus, FTDriveReadinessStatus> changed;
        Dictionary<string, KeyValuePair<DriveInfo, FTDriveReadinessStatus>> known;
        Timer timer;

        public DrivePoller(Action<DriveInfo, FTDriveReadinessStatus, FTDriveReadinessStatus> changed) => this.changed = changed;

        public void Start()
        {
            known = FTDrive.Snapshot();
            // The first tick comes one second after the baseline snapshot, so drives already
            // mounted when Start runs are not reported.
            timer = new Timer(_ => Poll(), null, 1000, 1000);
        }

        public void Stop() { timer?.Dispose(); timer = null; }

        /// <summary>
        /// Makes the timer fire at once and then every second after that. It does nothing before
        /// Start or after Stop.
        /// </summary>
        public void PollSoon() => timer?.Change(0, 1000);

        void Poll()
        {
            // A tick that arrives while another poll is still running is dropped rather than
            // queued, so changed is never called from two polls at once.
            if (!Monitor.TryEnter(this)) return;
            try
            {
                var old = known;
                known = FTDrive.Snapshot();
                foreach (var root in old.Keys.Union(known.Keys).ToList())
                {
                    // A missing key gives a default pair, whose Value is 0 (NotPresent) and whose
                    // Key is null. That is why now.Key ?? was.Key takes the DriveInfo from
                    // whichever side has one.
                    old.TryGetValue(root, out var was);
                    known.TryGetValue(root, out var now);
                    if (was.Value != now.Value) changed(now.Key ?? was.Key, was.Value, now.Value);
                }
            }
            catch (Exception ex) { FTLog.Error(ex.Message); }
            finally { Monitor.Exit(this); }
        }
    }
}
