/*
 * Translates file paths between three forms: real local paths, real paths on a drive under
 * "<drive>\Plug2Sync\Files\[Name]", and drive-independent virtual paths of the form "{n}\rest",
 * where n is an FTSpecialFolders value. GetVirtualEntryPath and GetDriveVirtualEntryPath turn real
 * paths into tokens; GetRealEntryPath and GetDriveRealEntryPath turn tokens back, the local side
 * consulting the FTCustomFolders given to the constructor for tokens 6 and 7. IsSpecialFolder and
 * IsPlug2SyncSpecialFolder decide whether a folder is excluded, using two static lookup lists and
 * lowercased system folder paths, all built on first use and shared by every caller. Enum values
 * double as indexes into FTDriveFolderPaths and FTSpecialFoldersNames.
 */
#region

using System;
using System.IO;
using Microsoft.Win32;
using System.Collections.Generic;
using JaldaRel.Utils;

#endregion

namespace JaldaRel.FileSyncCommon
{
    public class FTFileSyncFolders
    {
        /// <summary>
        /// Read only by GetRealEntryPathEx, to place "{6}" and "{7}" entries in the user's chosen
        /// folder.
        /// </summary>
        private FTCustomFolders customFolders;

        /// <summary>
        /// Subfolder names appended to a base folder both locally (FTCustomFolders defaults) and on
        /// the drive (GetCustomFolderPathDrive); they are public static fields, so changing one
        /// changes every later path built from it.
        /// </summary>
        public static string MySyncDocuments = "My Sync Documents";

        public static string MySyncMusic     = "My Sync Music";

        public static string MySyncPictures  = "My Sync Pictures";

        public static string MySyncVideos    = "My Sync Videos";

        public static string MySyncFiles = "My Sync Files";

        /// <summary>
        /// Indexed by FTSpecialFolders value: index 0 serves Undefined and any non-positive value,
        /// and 1 to 7 match Favorites to Other, e.g. MyMusic (3) gives "[MyMusic]".
        /// </summary>
        public static string[] FTDriveFolderPaths = new String[]
                                                                                                                       {
                                                                                                                         "[Undefined]",
                                                                                                    "[Favorites]",
                                                                                                    "[MyDocuments]",
                                                                                                    "[MyMusic]",
                                                                                                    "[MyPictures]",
                                                                                                    "[MyVideos]",
                                                                                                    "[MySyncDocuments]",
                                                                                                    "[Other]"
                                                                                                                       };

        /// <summary>
        /// Lowercased exact paths of the sync targets on both the drive and the PC; filled by
        /// CreateSpecialFolderCollection and kept for the life of the process.
        /// </summary>
        private static List<string> plug2SyncSpecialFolders;

        /// <summary>
        /// Lowercased drive roots and system folders that are excluded; built together with
        /// plug2SyncSpecialFolders.
        /// </summary>
        private static List<string> specialFolders;

        /// <summary>
        /// Per-folder caches filled on first request by the Get... helpers below; an empty result
        /// is not cached and is fetched again on the next call.
        /// </summary>
        private static string myDocuments;

        private static string myFavorites;

        private static string myMusic;

        private static string myPictures;

        private static string myVideos;

        private static string applicationData;

        private static string commonApplicationData;

        private static string commonProgramFiles;

        private static string programFiles;

        private static string desktop;

        private static string desktopDirectory;

        private static string internetCache;

        private static string localApplicationData;

        private static string myComputer;

        private static string recent;

        private static string sendTo;

        private static string startMenu;

        private static string startup;

        private static string system;

        private static string windir;

        /// <summary>
        /// Display names indexed like FTDriveFolderPaths; GetFolderPath uses entries 3 to 5 to name
        /// a fallback folder under Documents.
        /// </summary>
        public static string[] FTSpecialFoldersNames = new String[]
                                                                  {
                                                                    "Undefined",
                                                                    "Favorites",
                                                                    "My Documents",
                                                                    "My Music",
                                                                    "My Pictures",
                                                                    "My Videos",
                                                                    "My Sync Documents",
                                                                    "Other"
                                                                  };

        /// <summary>
        /// customFolders may be null only if GetRealEntryPath is never asked to resolve a "{6}" or
        /// "{7}" entry, since that path calls into it.
        /// </summary>
        public FTFileSyncFolders(FTCustomFolders customFolders)
        {
            this.customFolders = customFolders;
        }

        /// <summary>
        /// A backslash is always appended to drive, so it is passed without one, e.g. "E:" and
        /// MyMusic give "E:\Plug2Sync\Files\[MyMusic]".
        /// </summary>
        public static string GetDriveFolderPath(FTSpecialFolders folder, string drive)
        {
            drive += "\\";
            string rootPath = Path.Combine(drive, "Plug2Sync\\Files");
            // Undefined (-1) and any other non-positive value use index 0, giving
            // "...\Plug2Sync\Files\[Undefined]"; a value above 7 indexes past the array and
            // throws.
            if ((int) folder > 0)
            {
                return Path.Combine(rootPath, FTDriveFolderPaths[(int) folder]);
            }

            return Path.Combine(rootPath, FTDriveFolderPaths[0]);
        }

        /// <summary>
        /// Returns "" for MySyncDocs, Other and Undefined, and for Favorites when the system
        /// reports none; GetVirtualEntryPath relies on that to skip them.
        /// </summary>
        public static string GetFolderPath(FTSpecialFolders folder)
        {
            string resultPath = string.Empty;

            switch (folder)
            {
                case FTSpecialFolders.Favorites:
                    resultPath = Environment.GetFolderPath(Environment.SpecialFolder.Favorites);
                    break;
                case FTSpecialFolders.MyDocuments:
                    resultPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    break;
                case FTSpecialFolders.MyMusic:
                    resultPath = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic);
                    break;
                case FTSpecialFolders.MyPictures:
                    resultPath = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures);
                    break;
                case FTSpecialFolders.MyVideos:
                    resultPath = FTEnviroment.GetFolderPath(AdditionalSpecialFolders.MyVideo);
                    break;
                default:
                    resultPath = string.Empty;
                    break;
            }

            string documents = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

            // Music, Pictures and Videos fall back to a named folder under Documents, e.g.
            // MyPictures (4) gives "...\Documents\My Pictures". CreateDirectory makes it exist, so
            // even a lookup can write to disk, and later calls return the same folder.
            if (string.IsNullOrEmpty(resultPath))
            {
                switch (folder)
                {
                    case FTSpecialFolders.MyMusic:
                    case FTSpecialFolders.MyPictures:
                    case FTSpecialFolders.MyVideos:
                        resultPath = Path.Combine(documents, FTSpecialFoldersNames[(int) folder]);
                        Directory.CreateDirectory(resultPath);
                        break;
                }
            }

            return resultPath;
        }

        /// <summary>
        /// Checks the drive roots in order from Favorites to Other and stops at the first one
        /// contained in entryPath. For example, with drive "E:",
        /// "E:\Plug2Sync\Files\[MyMusic]\a.mp3" gives "{3}\a.mp3" and the root itself gives "{3}".
        /// A path under no root is returned unchanged.
        /// </summary>
        public static string GetDriveVirtualEntryPath(string entryPath, string drive)
        {
            for (int specialFolder = (int)FTSpecialFolders.Favorites; specialFolder <= (int)FTSpecialFolders.Other; specialFolder++)
            {
                string driveRoot = GetDriveFolderPath((FTSpecialFolders)specialFolder, drive);

                if (entryPath.Contains(driveRoot))
                {
                    // Replace removes every occurrence of the root, not only a leading one.
                    entryPath = entryPath.Replace(driveRoot, "");

                    // Strips the separator left after the root so the token is joined with exactly
                    // one backslash.
                    if (entryPath.StartsWith(@"\"))
                    {
                        entryPath = entryPath.Substring(1);
                    }

                    if (string.IsNullOrEmpty(entryPath))
                    {
                        entryPath = string.Format("{{{0}}}", specialFolder);
                    }
                    else
                    {
                        entryPath = string.Format(@"{{{0}}}\{1}", specialFolder, entryPath);
                    }

                    return entryPath;
                }
            }

            return entryPath;
        }

        /// <summary>
        /// Maps a local path to "{n}\rest" using the longest matching system folder, so a folder
        /// nested in another wins. With Music at "...\Documents\My Music", the path
        /// "...\Documents\My Music\a.mp3" matches both Documents and Music and gives "{3}\a.mp3".
        /// </summary>
        public static string GetVirtualEntryPath(string entryPath)
        {
            int maxLength = 0;
            string resultPath = entryPath;
            bool specialFolderFound = false;

            for (int specialFolder = (int)FTSpecialFolders.Favorites; specialFolder <= (int)FTSpecialFolders.Other; specialFolder++)
            {
                // MySyncDocs and Other have no system folder; GetFolderPath would return "" for
                // them.
                if((specialFolder != (int)FTSpecialFolders.MySyncDocs) && (specialFolder != (int)FTSpecialFolders.Other))
                {
                    string localRoot = GetFolderPath((FTSpecialFolders)specialFolder);

                    // The length test also rejects empty roots, which Contains would otherwise
                    // always match.
                    if (localRoot.Length > maxLength && entryPath.Contains(localRoot))
                    {
                        resultPath = entryPath.Replace(localRoot, "");

                        if (resultPath.StartsWith(@"\"))
                        {
                            resultPath = resultPath.Substring(1);
                        }

                        if (string.IsNullOrEmpty(resultPath))
                        {
                            resultPath = string.Format("{{{0}}}", specialFolder);
                        }
                        else
                        {
                            resultPath = string.Format(@"{{{0}}}\{1}", specialFolder, resultPath);
                        }

                        // A later root must be strictly longer to replace this result, so on equal
                        // lengths the earlier folder keeps it.
                        maxLength = localRoot.Length;
                        specialFolderFound = true;
                    }
                }
            }

            if (specialFolderFound)
            {
                return resultPath;
            }

            // With no match, the first three characters (a drive root such as "C:\") are dropped
            // and the rest goes under MySyncDocs: "D:\Work\x.txt" gives "{6}\Work\x.txt". A path
            // shorter than three characters throws here.
            resultPath = resultPath.Substring(3);
            if (string.IsNullOrEmpty(resultPath))
            {
                resultPath = string.Format("{{{0}}}", (int)FTSpecialFolders.MySyncDocs);
            }
            else
            {
                resultPath = string.Format(@"{{{0}}}\{1}", (int)FTSpecialFolders.MySyncDocs, resultPath);
            }
            return resultPath;
        }

        /// <summary>
        /// Converts a virtual path back to a local one. With rootPath, only that root is resolved
        /// and the rest of entryPath is appended, e.g. rootPath "{3}\Albums" and entryPath
        /// "{3}\Albums\x\y.mp3" give the Music folder's "Albums\x\y.mp3".
        /// </summary>
        public string GetRealEntryPath(string entryPath, FTSpecialFolders folderType, string rootPath = "")
        {
            if (string.IsNullOrEmpty(rootPath))
            {
                return GetRealEntryPathEx(entryPath, folderType);
            }

            string rootRealPath = GetRealEntryPathEx(rootPath, folderType);

            // Removes rootPath wherever it occurs, so entryPath is expected to lie under rootPath.
            string entryRealPath = entryPath.Replace(rootPath, "");

            if (entryRealPath.StartsWith(@"\"))
            {
                entryRealPath = entryRealPath.Substring(1);
            }

            return Path.Combine(rootRealPath, entryRealPath);
        }

        /// <summary>
        /// Reads the token from the first three characters, which relies on single-digit values; an
        /// input shorter than three characters throws.
        /// </summary>
        private string GetRealEntryPathEx(string entryPath, FTSpecialFolders folderType)
        {
            string specialFolder = entryPath.Substring(0, 3);

            if (specialFolder != string.Format("{{{0}}}", (int)FTSpecialFolders.MySyncDocs) && specialFolder != string.Format("{{{0}}}", (int)FTSpecialFolders.Other)) 
            {
                // Tokens 1 to 5 map to system folders through the static GetFolderPath, which
                // ignores customFolders; every occurrence of the token is replaced.
                for (int folder = (int)FTSpecialFolders.Favorites; folder <= (int)FTSpecialFolders.MyVideos; folder++)
                {
                    if (entryPath.Substring(0, 3) == string.Format("{{{0}}}", folder))
                    {
                        return entryPath.Replace(string.Format("{{{0}}}", folder), FTFileSyncFolders.GetFolderPath((FTSpecialFolders)folder));
                    }
                }
            }
            else if (specialFolder == string.Format("{{{0}}}", (int)FTSpecialFolders.MySyncDocs) || specialFolder == string.Format("{{{0}}}", (int)FTSpecialFolders.Other))
            {
                // Tokens 6 and 7 use folderType, not the token, to pick the user's folder. For
                // example, "{6}\Work\x.txt" with MyDocuments and no custom folder gives
                // "...\Documents\My Sync Documents\Work\x.txt".
                string root = customFolders.GetFolderPath(folderType);

                // Everything after "{n}\" is kept, middle folders too
                int index = entryPath.IndexOf("\\");
                
                // With no backslash, as in a bare "{6}", the folder root itself is returned.
                if (index > 0)
                {
                    string folders = entryPath.Substring(index);

                    if (folders.StartsWith(@"\"))
                    {
                        folders = folders.Substring(1);
                    }

                    return Path.Combine(root, folders);
                }
                
                return root;
            }

            // Reached for any token outside 1 to 7, e.g. "{8}", or for a path that is not virtual.
            throw new Exception("Unable to resolve virtual path");
        }

        /// <summary>
        /// Drive counterpart of GetRealEntryPath: resolves rootPath once and appends the rest of
        /// entryPath to it.
        /// </summary>
        public static string GetDriveRealEntryPath(string entryPath, string drive, FTSpecialFolders dataType, string rootPath = "")
        {
            if (string.IsNullOrEmpty(rootPath))
            {
                return GetDriveRealEntryPathEx(entryPath, drive, dataType);
            }

            string rootRealPath = GetDriveRealEntryPathEx(rootPath, drive, dataType);

            string entryRealPath = entryPath.Replace(rootPath, "");

            if (entryRealPath.StartsWith(@"\"))
            {
                entryRealPath = entryRealPath.Substring(1);
            }

            return Path.Combine(rootRealPath, entryRealPath);
        }

        /// <summary>
        /// Maps a virtual entry to a path on the drive for the data type being synced.
        /// </summary>
        private static string GetDriveRealEntryPathEx(string entryPath, string drive, FTSpecialFolders dataType)
        {
            // Any entry longer than three characters whose first three characters differ from
            // dataType's token, virtual or not, goes into dataType's sync subfolder after four
            // characters ("{n}\") are dropped. For example, dataType MyMusic and "{6}\Work\x.txt"
            // give "E:\Plug2Sync\Files\[MyMusic]\My Sync Music\Work\x.txt". Undefined's token
            // "{-1}" has four characters, so it never matches here.
            if (entryPath.Length > 3 && entryPath.Substring(0, 3) != string.Format("{{{0}}}", (int)dataType))
            {
                string driveFolderPath = GetCustomFolderPathDrive(dataType, drive);

                string folders = entryPath.Substring(4);

                return Path.Combine(driveFolderPath, folders);
            }

            // Reached when the prefix is dataType's own token or the entry has at most three
            // characters; the token is replaced by its drive folder, e.g. "{3}\a.mp3" gives
            // "E:\Plug2Sync\Files\[MyMusic]\a.mp3". Entries shorter than three characters throw
            // here.
            for (int folder = (int)FTSpecialFolders.Favorites; folder <= (int)FTSpecialFolders.Other; folder++)
            {
                if (entryPath.Substring(0, 3) == string.Format("{{{0}}}", folder))
                {
                    return entryPath.Replace(string.Format("{{{0}}}", folder), FTFileSyncFolders.GetDriveFolderPath((FTSpecialFolders)folder, drive));
                }
            }

            #region Обработка странного случая, когда в пути почемуто накапливаются спец. фолдеры, заменяем ":" на небо и пишем туда
            // Anything else is stored under the "[Undefined]" drive folder with colons removed, so
            // "C:\" becomes "...\[Undefined]\C\"; without that, a drive-qualified entry would
            // stand in for the base path in Path.Combine.
            string customPath =  FTFileSyncFolders.GetDriveFolderPath(FTSpecialFolders.Undefined, drive);
            customPath = Path.Combine(customPath, entryPath.Replace(":", ""));
            return customPath;
            #endregion
        }

        /// <summary>
        /// The four media types add their "My Sync" subfolder, e.g. MyVideos gives
        /// "...\[MyVideos]\My Sync Videos". Favorites, MySyncDocs, Other and Undefined all share
        /// the "[MySyncDocuments]" drive folder.
        /// </summary>
        private static string GetCustomFolderPathDrive(FTSpecialFolders dataType, string drive)
        {
            switch (dataType)
            {
                case FTSpecialFolders.MyDocuments:
                    return Path.Combine(FTFileSyncFolders.GetDriveFolderPath(dataType, drive), FTFileSyncFolders.MySyncDocuments);
                case FTSpecialFolders.MyMusic:
                    return Path.Combine(FTFileSyncFolders.GetDriveFolderPath(dataType, drive), FTFileSyncFolders.MySyncMusic);
                case FTSpecialFolders.MyPictures:
                    return Path.Combine(FTFileSyncFolders.GetDriveFolderPath(dataType, drive), FTFileSyncFolders.MySyncPictures);
                case FTSpecialFolders.MyVideos:
                    return Path.Combine(FTFileSyncFolders.GetDriveFolderPath(dataType, drive), FTFileSyncFolders.MySyncVideos);
                default:
                    return FTFileSyncFolders.GetDriveFolderPath(FTSpecialFolders.MySyncDocs, drive);
            }
        }

        /// <summary>
        /// Makes sure a file's parent folder exists before the file is written; CreateDirectory
        /// also creates any missing ancestors.
        /// </summary>
        public static void CheckParentFolder(string filePath)
        {
            string directoryPath = Path.GetDirectoryName(filePath);

            if (!Directory.Exists(directoryPath))
            {
                Directory.CreateDirectory(directoryPath);
            }
        }

        public static void CheckDirectory(string directoryPath)
        {
            if (!Directory.Exists(directoryPath))
            {
                Directory.CreateDirectory(directoryPath);
            }
        }

        /// <summary>
        /// Returns true for folders that are excluded. The checks run in order: exact system roots,
        /// anything under cache or system folders, anything under application data that is not also
        /// under a user folder, then the Plug2Sync targets. Any exception gives false.
        /// </summary>
        public static bool IsSpecialFolder(string folderPath, FTCustomFolders customFolders, string drive, FTSpecialFolders folderType)
        {

            try
            {
                folderPath = folderPath.ToLower();

                if (customFolders == null)
                {
                    return false;
                }

                // The lists are static and built once from the first caller's customFolders and
                // drive; later calls with other values reuse them, and only an empty list triggers
                // a rebuild.
                if (plug2SyncSpecialFolders == null || specialFolders == null)
                {
                    CreateSpecialFolderCollection(customFolders, drive);
                }

                if(plug2SyncSpecialFolders.Count <= 0  || specialFolders.Count <= 0)
                {
                    CreateSpecialFolderCollection(customFolders,drive);
                }
                
                // Exact match only: a drive root or system folder listed here is excluded itself,
                // and its contents only if a ContainsFolder test below catches them.
                if(specialFolders.Contains(folderPath))
                    return true;

                // These are substring tests, so any path containing one of these folders,
                // including all its subfolders, is excluded.
                if(ContainsFolder(folderPath, GetInternetCache()))
                    return true;
                if(ContainsFolder(folderPath, GetRecent()))
                    return true;
                if(ContainsFolder(folderPath, GetSendTo()))
                    return true;
                if(ContainsFolder(folderPath, GetStartMenu()))
                    return true;
                if(ContainsFolder(folderPath, GetStartup()))
                    return true;
                if(ContainsFolder(folderPath, GetSystem()))
                    return true;

                // Application data is excluded unless the path also contains the Favorites path, a
                // default "My Sync" folder path or the Desktop path.
                if((ContainsFolder(folderPath, GetApplicationData()) || 
                    ContainsFolder(folderPath, GetCommonApplicationData()) ||
                    ContainsFolder(folderPath, GetLocalApplicationData())))
                {
                    if(!ContainsFolder(folderPath, GetFavorites()) && !ContainsFolder(folderPath, GetMyDocuments()) && !ContainsFolder(folderPath, GetMyMusic()) &&
                       !ContainsFolder(folderPath, GetMyPictures()) && !ContainsFolder(folderPath, GetMyVideos()) && !ContainsFolder(folderPath, GetDesktop()))
                    return true;
                }
                
                if (IsPlug2SyncSpecialFolder(folderPath, customFolders, drive, folderType))
                    return true;
            }
            catch
            {
            }
            

            return false;
        }

        /// <summary>
        /// True when folderPath exactly matches a sync target on the drive or PC, or, for any row
        /// except Other, another row's system folder.
        /// </summary>
        public static bool IsPlug2SyncSpecialFolder(string folderPath, FTCustomFolders customFolders, string drive, FTSpecialFolders folderType)
        {
            try
            {
                folderPath = folderPath.ToLower();

                if (customFolders == null)
                {
                    return false;
                }

                if (plug2SyncSpecialFolders == null || specialFolders == null)
                {
                    CreateSpecialFolderCollection(customFolders, drive);
                }
                
                if(plug2SyncSpecialFolders.Count <= 0  || specialFolders.Count <= 0)
                {
                    CreateSpecialFolderCollection(customFolders,drive);
                }

                // Exact lowercased match against the drive sync folders and the custom folders.
                if(plug2SyncSpecialFolders.Contains(folderPath))
                    return true;

                // Another row's own folder (e.g. Pictures inside the home folder that is My Documents
                // under Mono) is synced by that row only
                if(folderType != FTSpecialFolders.Other)
                {
                    // Favorites is compared with the cached system Favorites path, and the other
                    // rows with the system folder from GetFolderPath rather than its "My Sync"
                    // subfolder.
                    if(folderType != FTSpecialFolders.Favorites && folderPath == GetFavorites())
                        return true;
                    if(folderType != FTSpecialFolders.MyDocuments && folderPath == GetFolderPath(FTSpecialFolders.MyDocuments).ToLower())
                        return true;
                    if(folderType != FTSpecialFolders.MyMusic && folderPath == GetFolderPath(FTSpecialFolders.MyMusic).ToLower())
                        return true;
                    if(folderType != FTSpecialFolders.MyPictures && folderPath == GetFolderPath(FTSpecialFolders.MyPictures).ToLower())
                        return true;
                    if(folderType != FTSpecialFolders.MyVideos && folderPath == GetFolderPath(FTSpecialFolders.MyVideos).ToLower())
                        return true;
                }
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// Rebuilds both lists from scratch. An exception stops the filling and leaves whatever was
        /// already added, and only an empty list causes another rebuild.
        /// </summary>
        private static void CreateSpecialFolderCollection(FTCustomFolders customFolders, string drive)
        {
            try
            {
                plug2SyncSpecialFolders = new List<string>();
                specialFolders = new List<string>();
                
                // Drive-side targets such as "e:\plug2sync\files\[mymusic]\my sync music",
                // lowercased by AddPlug2SyncSpecialFolder.
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, Path.Combine(GetDriveFolderPath(FTSpecialFolders.MyDocuments,drive), MySyncDocuments));
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, Path.Combine(GetDriveFolderPath(FTSpecialFolders.MyMusic,drive), MySyncMusic));
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, Path.Combine(GetDriveFolderPath(FTSpecialFolders.MyPictures,drive), MySyncPictures));
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, Path.Combine(GetDriveFolderPath(FTSpecialFolders.MyVideos,drive), MySyncVideos));

                // Custom folders that are not set resolve to their defaults; Favorites is not
                // added.
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, customFolders.MyDocuments);
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, customFolders.MyMusic);
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, customFolders.MyPictures);
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, customFolders.MyVideos);
                AddPlug2SyncSpecialFolder(plug2SyncSpecialFolders, customFolders.Other);

                #region особые ситуации, когда почемуто в путях оказывается диск или какакя та системная папка

                // The system drive root, both with and without its separator (e.g. "c:\" and
                // "c:"), taken from the System folder path.
                AddPlug2SyncSpecialFolder(specialFolders, GetSystem().Substring(0,3));
                AddPlug2SyncSpecialFolder(specialFolders, GetSystem().Substring(0,2));
                AddPlug2SyncSpecialFolder(specialFolders, GetApplicationData());
                AddPlug2SyncSpecialFolder(specialFolders, GetCommonApplicationData());
                AddPlug2SyncSpecialFolder(specialFolders, GetCommonProgramFiles());
                AddPlug2SyncSpecialFolder(specialFolders, GetProgramFiles());
                AddPlug2SyncSpecialFolder(specialFolders, GetDesktop());
                AddPlug2SyncSpecialFolder(specialFolders, GetDesktopDirectory());
                AddPlug2SyncSpecialFolder(specialFolders, GetInternetCache());
                AddPlug2SyncSpecialFolder(specialFolders, GetLocalApplicationData());
                AddPlug2SyncSpecialFolder(specialFolders, GetMyComputer());
                AddPlug2SyncSpecialFolder(specialFolders, GetRecent());
                AddPlug2SyncSpecialFolder(specialFolders, GetSendTo());
                AddPlug2SyncSpecialFolder(specialFolders, GetStartMenu());
                AddPlug2SyncSpecialFolder(specialFolders, GetStartup());
                AddPlug2SyncSpecialFolder(specialFolders, GetSystem());
                AddPlug2SyncSpecialFolder(specialFolders, GetWindir());
                      
                #endregion                
            }
            catch
            {}
        }

        // A Windows folder that this system lacks is "", which every path contains
        private static bool ContainsFolder(string folderPath, string folder)
        {
            return !string.IsNullOrEmpty(folder) && folderPath.Contains(folder);
        }

        /// <summary>
        /// Lowercases the path and skips empty values and duplicates; a null folderPath throws
        /// inside the try and is not added.
        /// </summary>
        private static void AddPlug2SyncSpecialFolder(List<string> folders, string folderPath)
        {
            try
            {
                folderPath = folderPath.ToLower();

                if(!string.IsNullOrEmpty(folderPath) && !folders.Contains(folderPath))
                    folders.Add(folderPath);
            }
            catch
            {}
        }

        /// <summary>
        /// Stores the path as read but returns it lowercased, unlike the other helpers, which store
        /// it lowercased.
        /// </summary>
        private static string GetMyDocuments()
        {
            if (String.IsNullOrEmpty(myDocuments))
            {
                myDocuments = FTCustomFolders.DefaultMyDocuments;
            }
            return myDocuments.ToLower();
        }

        private static string GetFavorites()
        {
            if (String.IsNullOrEmpty(myFavorites))
            {
                myFavorites = FTCustomFolders.DefaultFavorites.ToLower();
            }
            return myFavorites;
        }
        
        
        private static string GetMyMusic()
        {
            if (String.IsNullOrEmpty(myMusic))
            {
                myMusic = FTCustomFolders.DefaultMyMusic.ToLower();
            }
            return myMusic;
        }

        private static string GetMyPictures()
        {
            if (String.IsNullOrEmpty(myPictures))
            {
                myPictures = FTCustomFolders.DefaultMyPictures.ToLower();
            }
            return myPictures;
        }

        private static string GetMyVideos()
        {
            if (String.IsNullOrEmpty(myVideos))
            {
                myVideos = FTCustomFolders.DefaultMyVideos.ToLower();
            }
            return myVideos;
        }

        /// <summary>
        /// Each helper below reads its folder once and returns the cached lowercased path on later
        /// calls.
        /// </summary>
        private static string GetApplicationData()
        {
            if (String.IsNullOrEmpty(applicationData))
            {
                applicationData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData).ToLower();
            }
            return applicationData;
        }

        private static string GetCommonApplicationData()
        {
            if (String.IsNullOrEmpty(commonApplicationData))
            {
                commonApplicationData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToLower();
            }
            return commonApplicationData;
        }

        private static string GetCommonProgramFiles()
        {
            if(String.IsNullOrEmpty(commonProgramFiles))
            {
                commonProgramFiles = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles).ToLower();
            }
            return commonProgramFiles;
        }

        private static string GetProgramFiles()
        { 
            if(String.IsNullOrEmpty(programFiles))
            {
                programFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToLower();
            }
            return programFiles;
        }

        private static string GetDesktop()
        {
            if(String.IsNullOrEmpty(desktop))
            {
                desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop).ToLower();
            }
            return desktop;
        }

        private static string GetDesktopDirectory()
        {
             if (String.IsNullOrEmpty(desktopDirectory))
            {
                desktopDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory).ToLower();
            }
            return desktopDirectory;
        }

        private static string GetInternetCache()
        {
            if (String.IsNullOrEmpty(internetCache))
            {
                internetCache = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache).ToLower();
            }
            return internetCache;
        }

        private static string GetLocalApplicationData()
        {
            if (String.IsNullOrEmpty(localApplicationData))
            {
                localApplicationData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData).ToLower();
            }
            return localApplicationData;
        }

        private static string GetMyComputer()
        {
            if(String.IsNullOrEmpty(myComputer))
            {
                myComputer = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer).ToLower();
            }
            return myComputer;
        }

        private static string GetRecent()
        {
            if (String.IsNullOrEmpty(recent))
            {
                recent = Environment.GetFolderPath(Environment.SpecialFolder.Recent).ToLower();
            }
            return recent;
        }

        private static string GetSendTo()
        {
            if (String.IsNullOrEmpty(sendTo))
            {
                sendTo = Environment.GetFolderPath(Environment.SpecialFolder.SendTo).ToLower();
            }
            return sendTo;
        }

        private static string GetStartMenu()
        {
            if (String.IsNullOrEmpty(startMenu))
            {
                startMenu = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu).ToLower();
            }
            return startMenu;
        }

        private static string GetStartup()
        {
            if (String.IsNullOrEmpty(startup))
            {
                startup = Environment.GetFolderPath(Environment.SpecialFolder.Startup).ToLower();
            }
            return startup;
        }

        private static string GetSystem()
        {
            if (String.IsNullOrEmpty(system))
            {
                system = Environment.GetFolderPath(Environment.SpecialFolder.System).ToLower();
            }
            return system;
        }

        /// <summary>
        /// When the windir variable is unset, ToLower throws; the only caller in this class catches
        /// the exception.
        /// </summary>
        private static string GetWindir()
        {
            if (String.IsNullOrEmpty(windir))
            {
                windir = Environment.GetEnvironmentVariable("windir").ToLower();
            }
            return windir;
        }

        /// <summary>
        /// Values serve as both "{n}" token digits and indexes into FTDriveFolderPaths and
        /// FTSpecialFoldersNames, so renumbering members changes stored virtual paths and array
        /// lookups. 0 is unused, and single digits keep every token three characters long, which
        /// the Substring(0, 3) checks depend on.
        /// </summary>
        public enum FTSpecialFolders
        {
            Undefined = -1,
            Favorites = 1,
            MyDocuments,
            MyMusic,
            MyPictures,
            MyVideos,
            MySyncDocs,
            Other,
            // Bounds of the folders that have a display name (Favorites to My Videos)
            Applications = Favorites,
            Personal = MySyncDocs
        }
    }
}
