using JaldaRel.Log;
using JaldaRel.Utils;

namespace JaldaRel.FileSyncCommon
{
    /// <summary>
    /// Contains information about settings value, which must remove files from destination device.
    /// </summary>
    public class FTDeletionSettings
    {
        /// <summary>
        /// True if remove files on current pc, otherwise - false.
        /// </summary>
        public bool IsDeletedOnCurrent { get; set; }

        /// <summary>
        /// True if remove files on device, otherwise - false.
        /// </summary>
        public bool IsDeletedOnDevice { get; set; }

        /// <summary>
        /// True if remove files permanently, otherwise - false.
        /// </summary>
        public bool IsDeletedPermanently { get; set; }

        /// <summary>
        /// Initialize of object created by bool values of removing files.
        /// </summary>
        /// <param name="isDeletedOnCurrent">True if remove files on current pc, otherwise - false.</param>
        /// <param name="isDeletedOnDevice">True if remove files on device, otherwise - false.</param>
        /// <param name="isDeletedPermanently">True if remove files permanently, otherwise - false.</param>
        public FTDeletionSettings(bool isDeletedOnCurrent, bool isDeletedOnDevice, bool isDeletedPermanently)
        {
            IsDeletedOnCurrent = isDeletedOnCurrent;
            IsDeletedOnDevice = isDeletedOnDevice;
            IsDeletedPermanently = isDeletedPermanently;
        }
    }
}
