/*
 * Maps a path to one of three icon indexes with IconIndex, then turns an index into a stock system
 * icon at the size that ImageListSize picks. Callers call IconIndex first and pass its result to
 * Icon.
 */
using System.Drawing;
using System.IO;

namespace JaldaRel.CustomUI
{
    public enum SysImageListSize
    {
        largeIcons = 0,
        smallIcons = 1
    }

    /// <summary>
    /// The small or large icons of drives and folders, from the icons that System.Drawing offers.
    /// </summary>
    public class FTSysImageList
    {
        private const int DriveIcon = 0;
        private const int FolderIcon = 1;
        private const int ComputerIcon = 2;

        public SysImageListSize ImageListSize { get; set; }

        /// <summary>
        /// An existing folder with no parent, such as "/" or "C:\", gives DriveIcon, and any other
        /// existing folder gives FolderIcon. A path that is not an existing folder gives
        /// ComputerIcon; this includes a file, a missing path or null.
        /// </summary>
        public int IconIndex(string path)
        {
            if (Directory.Exists(path))
            {
                return new DirectoryInfo(path).Parent == null ? DriveIcon : FolderIcon;
            }
            return ComputerIcon;
        }

        public Icon Icon(int index)
        {
            Icon icon;
            switch (index)
            {
                case DriveIcon:
                    icon = SystemIcons.Shield;
                    break;
                case FolderIcon:
                    icon = SystemIcons.Application;
                    break;
                default:
                    icon = SystemIcons.WinLogo;
                    break;
            }
            // Any value other than smallIcons, including largeIcons, gives 32 by 32.
            Size size = ImageListSize == SysImageListSize.smallIcons ? new Size(16, 16) : new Size(32, 32);
            // The Icon(Icon, Size) constructor picks the closest image in the stock icon, and each
            // call returns a new Icon object.
            return new Icon(icon, size);
        }
    }
}
