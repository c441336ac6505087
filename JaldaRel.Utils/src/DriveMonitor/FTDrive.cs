using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using JaldaRel.Log;

namespace JaldaRel.Utils.DriveMonitor
{
    /// <summary>
    /// How ready a drive is. The callers use three naming schemes; names that mean the same thing share a value.
    /// </summary>
    public enum FTDriveReadinessStatus
    {
        NotPresent = 0, drive_isnt_ready = NotPresent, device_drive_disconnected = NotPresent,
        ReadyWritable = 1, drive_ready = ReadyWritable, device_drive_writable = ReadyWritable,
        device_drive_readonly = 2,
        device_drive_connected = 3, // mounted, but its file system does not answer
    }

    /// <summary>
    /// A drive. On this host it is a file system that DriveInfo.GetDrives() reports, mounted from a device under
    /// /dev/ (a USB stick, a card, a CD, a loop-mounted image), other than the system root / and mounts under /boot
    /// or /snap. Its root path (the mount point here, "E:" on Windows) is its DriveLetter.
    /// </summary>
    public class FTDrive
    {
        static readonly Icon largeIcon = new Icon(SystemIcons.WinLogo, 32, 32), smallIcon = new Icon(SystemIcons.WinLogo, 16, 16);
        string id;

        public FTDrive(DriveInfo driveInfo)
        {
            DriveInfo = driveInfo;
            DriveLetter = GetDriveLetter(driveInfo);
            var mount = Entry(Mounts(), DriveLetter);
            // A loop-mounted image stands in for a USB drive on this host.
            IsUsb = mount != null && (mount[0].StartsWith("/dev/loop") || SysPath(mount[0]).Contains("/usb"));
            try { if (File.Exists(IdFile)) id = File.ReadAllText(IdFile).Trim(); } catch (Exception ex) { FTLog.Error(ex.Message); }
            DriveCachedStatus = DriveStatus;
        }

        public DriveInfo DriveInfo { get; }
        public string DriveLetter { get; }
        public bool IsUsb { get; }
        public Icon DriveLargeIcon => largeIcon;
        public Icon DriveSmallIcon => smallIcon;
        public FTDriveReadinessStatus DriveCachedStatus { get; set; }
        public FTDriveReadinessStatus DriveStatus => Status(DriveInfo, Mounts());

        /// <summary>The partnership ID. It is written to the drive (Plug2Sync/Plug2Sync.id) so that it is known when the drive comes back.</summary>
        public string DrivePlug2SyncID
        {
            get => id;
            set { id = value; InitializeDrive(); }
        }

        string IdFile => Path.Combine(DriveInfo.RootDirectory.FullName, "Plug2Sync", "Plug2Sync.id");

        /// <summary>Makes the drive's Plug2Sync folder, where the sync keeps its data, and writes the ID into it.</summary>
        public void InitializeDrive()
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(IdFile));
                if (!string.IsNullOrEmpty(id)) File.WriteAllText(IdFile, id);
            }
            catch (Exception ex) { FTLog.Error(ex.Message); }
        }

        /// <summary>"name (root)": the name is the mount point's folder name (named after the volume label by the
        /// automounter), else the drive type followed by extension.</summary>
        public string GetVolumeName(string extension)
        {
            var name = Path.GetFileName(DriveLetter);
            return $"{(string.IsNullOrEmpty(name) ? DriveInfo.DriveType + " " + extension : name)} ({DriveLetter})";
        }

        public static string GetDriveLetter(DriveInfo driveInfo) => driveInfo.RootDirectory.FullName.TrimEnd('\\');

        // The mount table: device, mount point, type, options (octal escapes such as \040 decoded).
        internal static string[][] Mounts() => File.ReadAllLines("/proc/mounts")
            .Select(l => l.Split(' ').Select(f => Regex.Replace(f, @"\\([0-7]{3})", c => ((char)Convert.ToInt32(c.Groups[1].Value, 8)).ToString())).ToArray())
            .Where(m => m.Length > 3).ToArray();

        static string[] Entry(string[][] mounts, string root) => mounts.LastOrDefault(m => m[1] == root);

        static bool IsDrive(string[] m) => m != null && m[0].StartsWith("/dev/") && m[1] != "/" && !Regex.IsMatch(m[1], "^/(boot|snap)(/|$)") && Directory.Exists(m[1]);

        internal static FTDriveReadinessStatus Status(DriveInfo driveInfo, string[][] mounts)
        {
            var mount = Entry(mounts, GetDriveLetter(driveInfo));
            return mount == null ? FTDriveReadinessStatus.NotPresent : !driveInfo.IsReady ? FTDriveReadinessStatus.device_drive_connected
                : mount[3].Split(',').Contains("ro") ? FTDriveReadinessStatus.device_drive_readonly : FTDriveReadinessStatus.ReadyWritable;
        }

        /// <summary>The drives mounted now, by root, with their status.</summary>
        internal static Dictionary<string, KeyValuePair<DriveInfo, FTDriveReadinessStatus>> Snapshot()
        {
            var mounts = Mounts();
            var drives = new Dictionary<string, KeyValuePair<DriveInfo, FTDriveReadinessStatus>>();
            foreach (var d in DriveInfo.GetDrives())
                if (IsDrive(Entry(mounts, GetDriveLetter(d)))) drives[GetDriveLetter(d)] = new KeyValuePair<DriveInfo, FTDriveReadinessStatus>(d, Status(d, mounts));
            return drives;
        }

        [DllImport("libc")]
        static extern int readlink(string path, byte[] buffer, int size);

        // The sysfs device path of a block device, e.g. ../../devices/pci0000:00/.../usb2/.../block/sdb/sdb1.
        static string SysPath(string device)
        {
            var b = new byte[1024];
            try { var n = readlink("/sys/class/block/" + Path.GetFileName(device), b, b.Length); return n > 0 ? Encoding.UTF8.GetString(b, 0, n) : ""; }
            catch (Exception) { return ""; }
        }
    }
}
