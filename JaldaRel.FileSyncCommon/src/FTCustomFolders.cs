/*
 * Holds six user-chosen local sync folders and, for any left empty, falls back to a computed
 * default beside the matching user folder. The static Default properties build those fallbacks by
 * joining a folder from FTFileSyncFolders.GetFolderPath with one of its "My Sync ..." names. The
 * instance properties choose between the stored value and that default on every read.
 * GetFolderPath maps an FTSpecialFolders value to the matching instance property, and
 * FTFileSyncFolders uses it to resolve "{6}" and "{7}" virtual paths into real local ones.
 */
#region Using Directives


#endregion

namespace JaldaRel.FileSyncCommon
{
    public class FTCustomFolders
    {
        /// <summary>
        /// Each stored value must be non-null, since the getters read Length; an empty string means
        /// "use the default".
        /// </summary>
        private string favorites;
        private string myDocuments;
        private string myMusic;
        private string myPictures;
        private string myVideos;
        private string other;

        #region Default custom folders

        /// <summary>
        /// Favorites has no "My Sync" subfolder: the default is the system Favorites folder itself,
        /// which may be empty where the system reports none.
        /// </summary>
        public static string DefaultFavorites
        {
            get { return FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.Favorites); }
        }

        /// <summary>
        /// The default is a subfolder of Documents, e.g. "...\Documents" gives "...\Documents\My
        /// Sync Documents".
        /// </summary>
        public static string DefaultMyDocuments
        {
            get
            {
                return
                    System.IO.Path.Combine(
                        FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyDocuments),
                        FTFileSyncFolders.MySyncDocuments);
            }
        }

        /// <summary>
        /// Music, Pictures and Videos defaults follow the same pattern; when the system reports no
        /// such folder, FTFileSyncFolders.GetFolderPath creates a base folder under Documents
        /// first.
        /// </summary>
        public static string DefaultMyMusic
        {
            get
            {
                return
                    System.IO.Path.Combine(
                        FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyMusic),
                        FTFileSyncFolders.MySyncMusic);
            }
        }

        public static string DefaultMyPictures
        {
            get
            {
                return
                    System.IO.Path.Combine(
                        FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures),
                        FTFileSyncFolders.MySyncPictures);
            }
        }

        public static string DefaultMyVideos
        {
            get
            {
                return
                    System.IO.Path.Combine(
                        FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyVideos),
                        FTFileSyncFolders.MySyncVideos);
            }
        }

        /// <summary>
        /// Other has no special folder of its own, so it sits under Documents as "My Sync Files",
        /// beside My Sync Documents.
        /// </summary>
        public static string DefaultOther
        {
            get
            {
                return
                    System.IO.Path.Combine(
                        FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyDocuments),
                        FTFileSyncFolders.MySyncFiles);
            }
        }
        #endregion

        #region Custom folders

        /// <summary>
        /// The choice is made on each access, so an unset folder follows the current system folder
        /// rather than a value fixed at construction.
        /// </summary>
        public string Favorites
        {
            get
            {
                if (favorites.Length > 0)
                {
                    return favorites;
                }
                return DefaultFavorites;
            }
        }

        public string MyDocuments
        {
            get
            {
                if (myDocuments.Length > 0)
                {
                    return myDocuments;
                }
                return DefaultMyDocuments;
            }
        }

        public string MyMusic
        {
            get
            {
                if (myMusic.Length > 0)
                {
                    return myMusic;
                }
                return DefaultMyMusic;
            }
        }

        public string MyPictures
        {
            get
            {
                if (myPictures.Length > 0)
                {
                    return myPictures;
                }
                return DefaultMyPictures;
            }
        }

        public string MyVideos
        {
            get
            {
                if (myVideos.Length > 0)
                {
                    return myVideos;
                }
                return DefaultMyVideos;
            }
        }

        public string Other
        {
            get
            {
                if (other.Length > 0)
                {
                    return other;
                }
                return DefaultOther;
            }
        }

        #endregion

        /// <summary>
        /// Values are stored as given with no checks, so pass "" rather than null for a folder that
        /// should use its default.
        /// </summary>
        public FTCustomFolders(string favorites, string myDocuments, string myMusic, string myPictures, string myVideos, string other)
        {
            this.favorites = favorites;
            this.myDocuments = myDocuments;
            this.myMusic = myMusic;
            this.myPictures = myPictures;
            this.myVideos = myVideos;
            this.other = other;
        }

        /// <summary>
        /// MySyncDocs and Undefined have no case of their own and take the default branch, giving
        /// the Other folder; every branch assigns result, so it is never returned as null.
        /// </summary>
        public string GetFolderPath(FTFileSyncFolders.FTSpecialFolders folderType)
        {
            string result = null;

            switch (folderType)
            {
                case FTFileSyncFolders.FTSpecialFolders.Favorites:
                    result = Favorites;
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyDocuments:
                    result = MyDocuments;
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyMusic:
                    result = MyMusic;
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyPictures:
                    result = MyPictures;
                    break;
                case FTFileSyncFolders.FTSpecialFolders.MyVideos:
                    result = MyVideos;
                    break;
                case FTFileSyncFolders.FTSpecialFolders.Other:
                    result = Other;
                    break;
                default:
                    result = Other;
                    break;
            }

            return result;
        }
    }
}
