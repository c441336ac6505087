/*
 * Decides whether a file should be left out of a sync, using settings read once in the constructor
 * from a dictionary whose keys begin with a prefix chosen by the data type. IsFiltered applies
 * three tests in turn: size, age against a sync period in days, and membership in a fixed list of
 * media extensions. Missing keys fall back to defaults: no period, media skipped, large files
 * allowed, a size of 0 and system files ignored.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace JaldaRel.FileSyncCommon
{
    public class FTMyDocsFilter : IFTFileFilter
    {
        #region Private members

        private int syncPeriod;
        private bool skipMediaFiles;
        private bool skipLargeFiles;
        private float skipFileSize;
        private bool ignoreSystemFiles;
        #endregion

        #region Accessors

        public int SyncPeriodDays
        {
            get { return syncPeriod; }
            set { syncPeriod = value; }
        }
        public bool SkipMediaFiles
        {
            get { return skipMediaFiles; }
            set { skipMediaFiles = value; }
        }
        public bool SkipLargeFiles
        {
            get{ return skipLargeFiles; }
            set{ skipLargeFiles = value; }
        }
        public float SkipFileSizeKB
        {
            get{ return skipFileSize; }
            set{ skipFileSize = value; }
        }
        public bool SkipSystemFiles
        {
            get{ return ignoreSystemFiles; }
            set{ ignoreSystemFiles = value; }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Each present value is unboxed with a direct cast, so a setting stored under another
        /// type, such as a long for SyncPeriod, throws InvalidCastException.
        /// </summary>
        public FTMyDocsFilter(Dictionary<string, object> filterSettings, FTFileSyncFolders.FTSpecialFolders dataType)
		{
            string prefix;
            switch (dataType)
            {
                case FTFileSyncFolders.FTSpecialFolders.MyDocuments:
                    prefix = "MyDocs";
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyMusic:
                    prefix = "MyMus";
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyPictures:
                    prefix = "MyPics";
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyVideos:
                    prefix = "MyVids";
                    break;
                case FTFileSyncFolders.FTSpecialFolders.Other:
                    prefix = "Other";
                    break;
                // Any other data type reads the MyDocs keys.
                default:
                    prefix = "MyDocs";
                    break;
            }
            object value;
            if (filterSettings.TryGetValue(prefix + "SyncPeriod", out value))
                syncPeriod = (int)value;
            else
                syncPeriod = 0;
            if (filterSettings.TryGetValue(prefix + "SkipMediaFiles", out value))
                skipMediaFiles = (bool)value;
            else
                skipMediaFiles = true;
            if (filterSettings.TryGetValue(prefix + "SkipLargeFiles", out value))
                skipLargeFiles = (bool)value;
            else
                skipLargeFiles = false;
            object unitsValue;

            // The size arrives as a string parsed as an unsigned 32-bit number, and its unit code
            // scales it. Code 0 keeps it, 1 multiplies by 1024, 2 by 1024 twice, and any other
            // code by 1024; for example, "5" with unit 1 stores 5120. Without a size key or a
            // units key, the stored size is 0.
            if (filterSettings.TryGetValue(prefix + "SkipFilesSize", out value))
            {
                int maxSize = (int)System.Convert.ToUInt32((string)value);
                if (filterSettings.TryGetValue(prefix + "SkipFileSizeUnits", out unitsValue))
                {
                    int units = (int)unitsValue;
                    switch (units)
                    {
                        case 0:
                            skipFileSize = maxSize;
                            break;
                        case 1:
                            skipFileSize = maxSize * 1024;
                            break;
                        case 2:
                            skipFileSize = maxSize * 1024 * 1024;
                            break;
                        default:
                            skipFileSize = maxSize * 1024;
                            break;
                    }
                }
                else
                    skipFileSize = 0;
            }
            else
                skipFileSize = 0;
            if (filterSettings.TryGetValue(prefix + "IgnoreSystem", out value))
                ignoreSystemFiles = (bool)value;
            else
                ignoreSystemFiles = true;
        }

        #endregion

        #region Private Methods

        #region Media

        /// <summary>
        /// Lower-cases the extension before looking it up, so ".JPG" matches, while an empty
        /// extension is never media. The list covers images and drawings as well as music and
        /// video.
        /// </summary>
        bool IsMediaFile(string fileExtension)
        {
            string[] mediaTypes = {
                                ".pct",".bmp",".gif",".jpg",".jpeg",".png",
                                ".psd",".psp",".thm",".tif",
                                ".ai",".drw",".dxf",".eps",".ps", 
                                ".svg", ".3dm", ".dwg", ".pln",
                                // Music
                                ".aac", ".aif", ".iff", ".m3u", ".mid",
                                ".midi", ".mp3", ".mpa", ".ra", ".wav", ".wma",
                                // Video
                                ".3g2", ".3gp", ".asf", ".asx", ".avi", ".flv",
                                ".mkv", ".mov", ".mp4", ".mpg", ".qt", ".rm", 
                                ".swf", ".vob", ".wmv" };
            return Array.IndexOf(mediaTypes, fileExtension.ToLower()) >= 0;
        }

        #endregion

        #region IsFiltered

        /// <summary>
        /// Returns true when the file should be skipped; the tests run in order and the first match
        /// decides.
        /// </summary>
        public bool IsFiltered(FileInfo file)
        {
            // A missing file (one deleted since the last sync) has no size or dates: only its type can filter it
            // if file size more allowed do not process it
            if (skipLargeFiles && file.Exists && ((file.Length) >= (skipFileSize * 1024)))
                return true;

            // if file wasn't modified within sync period, do not process it
            if (syncPeriod > 0 && file.Exists)
            {
                DateTime date;
                if (file.LastWriteTime > file.CreationTime)
                    date = file.LastWriteTime;
                else
                    date = file.CreationTime;
                if ((DateTime.Now - date).TotalDays >= syncPeriod)
                    return true;
            }

            // if file type is from Media, do not process it
            if (skipMediaFiles && IsMediaFile(Path.GetExtension(file.FullName)))
                return true;

            return false;
        }
        #endregion

        #endregion
    }
}
