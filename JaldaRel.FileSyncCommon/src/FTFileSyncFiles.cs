/*
 * Static helpers for the sync code. They map a source file to its location on a drive, test
 * whether a file can be opened, and decide when a recorded change has waited long enough. They
 * also copy, move and delete files and folders. The wait checks measure from the DateAdded time
 * stored in an FTFileSystemInfo. Copy, move and delete clear read-only flags before acting and log
 * failures through FTLog instead of throwing; the exceptions are a full disk during a copy and
 * errors from the delete inside DeleteDirectory.
 */
using System;
using System.Collections.Generic;
using System.IO;
using JaldaRel.Log;
using Microsoft.VisualBasic.FileIO;

namespace JaldaRel.FileSyncCommon
{
    public static class FTFileSyncFiles
    {
        #region Public Methods
        /// <summary>
        /// Works in two steps: the source path is first turned into its virtual entry path, then
        /// that virtual path is resolved to a real path on the given drive for the data type, with
        /// an empty string as the last argument.
        /// </summary>
        public static string GetDriveFilePath(string sourceFilePath
                                                , string drive
                                                , FTFileSyncFolders.FTSpecialFolders dataType)
        {
            string virtualFolder = FTFileSyncFolders.GetVirtualEntryPath(sourceFilePath);
            return FTFileSyncFolders.GetDriveRealEntryPath(virtualFolder, drive, dataType, "");
        }

        /// <summary>
        /// Tries to open the file for reading while letting others read and write. Any exception,
        /// whether a sharing conflict, denied access or a bad path, is reported as locked, while a
        /// missing file counts as not locked.
        /// </summary>
        public static bool IsFileLocked(string filePath)
        {
            try
            {
                if (!File.Exists(filePath))
                    return false;
                using (FileStream fs = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    fs.Close();
                }
                return false;
            }
            catch (System.Exception)
            {
                return true;
            }
        }

        /// <summary>
        /// Stricter than IsFileLocked because it asks for read and write access, so a file that can
        /// be read but not written, such as one marked read-only, also reports true.
        /// </summary>
        public static bool IsFileOpened(string filePath)
        {
            try
            {
                if (!File.Exists(filePath))
                    return false;
                using (FileStream fs = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite))
                {
                    fs.Close();
                }
                return false;
            }
            catch (System.Exception)
            {
                return true;
            }
        }

        /// <summary>
        /// Grants one second of waiting per 65,536 bytes of file size, using integer division. A
        /// 1,000,000-byte file gives 15, so it expires once more than 15 seconds have passed since
        /// DateAdded. A file under 65,536 bytes gives 0 and expires as soon as any time has passed,
        /// and a file that no longer exists expires at once.
        /// </summary>
        public static bool IsWaitTimeExpired(FTFileSystemInfo file)
        {
            FileInfo fileInfo = new FileInfo(file.FullPath);
            TimeSpan waitTime = DateTime.Now - file.DateAdded;
            if (!fileInfo.Exists)
                return true;
            if (fileInfo.Length / 65536 < waitTime.TotalSeconds)
                return true;
            return false;
        }

        /// <summary>
        /// Expires once strictly more than intervalSeconds have passed since DateAdded; unlike
        /// IsWaitTimeExpired, the result does not depend on the file's size or on whether it still
        /// exists.
        /// </summary>
        public static bool IsWaitTimeForChangesExpired(FTFileSystemInfo file, int intervalSeconds)
        {
            FileInfo fileInfo = new FileInfo(file.FullPath);
            TimeSpan waitTime = DateTime.Now - file.DateAdded;
            if (intervalSeconds < waitTime.TotalSeconds)
                return true;
            return false;
        }

        /// <summary>
        /// The comparison is exact and case-sensitive, so only a lower-case ".tmp" extension
        /// matches, and a name with no extension is never excluded.
        /// </summary>
        public static bool IsExcludedExtension(FileSystemInfo fileInfo)
        {
            string[] excludedExtensions = { ".tmp" };
            string fileExtension;
            if (fileInfo.Extension.Length > 0)
            {
                fileExtension = fileInfo.Extension;
                foreach (string extension in excludedExtensions)
                {
                    if (extension == fileExtension) return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Moves with overwrite allowed, so an existing destination is replaced, and its read-only
        /// flag is cleared first so the overwrite is not refused. Failures are logged and not
        /// rethrown, so the caller is not told whether the move happened.
        /// </summary>
        public static void MoveFile(string sourceFileName, string destFileName)
        {
            try
            {
                FileInfo destFileInfo = new FileInfo(destFileName);
                if ((destFileInfo != null) && (destFileInfo.Exists) && (destFileInfo.IsReadOnly))
                    destFileInfo.IsReadOnly = false;
                FileSystem.MoveFile(sourceFileName, destFileName, true);
            }
            catch (System.Exception e)
            {
                FTLog.Error(e.Message);
            }
        }

        /// <summary>
        /// Returns the new copy, or null when the source is missing or the copy fails for any
        /// reason other than a full disk. The target folder is created if needed, and an existing
        /// read-only copy is made writable before it is overwritten.
        /// </summary>
        public static FileInfo CopyFile(FileInfo fileInfo, string folderPath)
        {
            FileInfo newFileInfo = null;
            try
            {
                if (File.Exists(fileInfo.FullName))
                {
                    if (!Directory.Exists(folderPath))
                        Directory.CreateDirectory(folderPath);
                    string path = Path.Combine(folderPath, fileInfo.Name);
                    newFileInfo = new FileInfo(path);
                    if ((newFileInfo != null) && (newFileInfo.Exists) && (newFileInfo.IsReadOnly))
                        newFileInfo.IsReadOnly = false;
                    // Reset so that a failed CopyTo leaves null to be returned, not the info for
                    // the target path.
                    newFileInfo = null;
                    newFileInfo = fileInfo.CopyTo(path, true);
                }
            }
            catch (System.IO.IOException e)
            {
                FTLog.Error(e.Message);
                // Disk full: ERROR_DISK_FULL on Windows, the raw ENOSPC (28) under Mono
                int hr = System.Runtime.InteropServices.Marshal.GetHRForException(e);
                if (hr == -2147024784 || hr == 28)
                {
                    // The part copied so far is removed, as Windows does, so that a later run does
                    // not take it for a newer copy
                    File.Delete(Path.Combine(folderPath, fileInfo.Name));
                    // A full disk is the one failure from this method that reaches the caller, as
                    // an OutOfDiskSpaceException carrying the original message.
                    throw new OutOfDiskSpaceException(e.Message, e.InnerException);
                }
            }
            catch (System.Exception e)
            {
                FTLog.Error(e.Message);
            }
            return newFileInfo;
        }

        static public void DeleteFile(string filePath, bool deletePermanently)
        {
            RemoveFile(filePath, deletePermanently);
        }

        static public void DeleteFile(string fileName, string folderPath, bool deletePermanently)
        {
            RemoveFile(Path.Combine(folderPath, fileName), deletePermanently);
        }

        /// <summary>
        /// Attributes are cleared across the whole tree first so that read-only files do not stop
        /// the recursive delete; exceptions from the delete itself are not caught here.
        /// </summary>
        static public void DeleteDirectory(string folderName)
        {
            ClearAttributes(folderName);
            Directory.Delete(folderName, true);
        }

        /// <summary>
        /// Walks subfolders depth-first before the folder's own files and resets every reachable
        /// file to Normal attributes. Folders whose listing fails and files that cannot be changed
        /// are skipped silently, folder attributes are left unchanged, and a path that is not an
        /// existing folder does nothing.
        /// </summary>
        static public void ClearAttributes(string dirPath)
        {
            if (Directory.Exists(dirPath))
            {
                string[] dirs = null;
                try
                {
                    dirs = Directory.GetDirectories(dirPath);
                }
                catch { }
                if (dirs != null && dirs.Length > 0)
                {
                    foreach (string dir in dirs)
                    {
                        ClearAttributes(dir);
                    }
                }

                string[] files = null;
                try
                {
                    files = Directory.GetFiles(dirPath);
                }
                catch { }
                if (files != null && files.Length > 0)
                {
                    foreach (string file in files)
                    {
                        try
                        {
                            File.SetAttributes(file, FileAttributes.Normal);
                        }
                        catch { }
                    }
                }
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Does nothing if the file is absent. Otherwise it clears read-only, then either deletes
        /// the file outright or passes it to RecycleBin.FileSystem with SendToRecycleBin.
        /// OnlyErrorDialogs lets these routines show a dialog on error, and exceptions are logged,
        /// not rethrown.
        /// </summary>
        static private void RemoveFile(string filePath, bool deletePermanently)
        {
            try
            {
                FileInfo fileInfo = new FileInfo(filePath);
                if (fileInfo.Exists)
                {
                    if (fileInfo.IsReadOnly)
                        fileInfo.IsReadOnly = false;
                    if (deletePermanently)
                        FileSystem.DeleteFile(filePath, UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently);
                    else
                        RecycleBin.FileSystem.DeleteFile(filePath, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin);
                }
            }
            catch (System.Exception e)
            {
                FTLog.Error(e.Message);
            }
        }
        #endregion
    }
}
