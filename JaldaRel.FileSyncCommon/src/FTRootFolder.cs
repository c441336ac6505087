/*
 * Pairs one FTSpecialFolders row type with an enabled flag; both can be changed after construction
 * and are stored without any validation.
 */
#region

using System;

#endregion

namespace JaldaRel.FileSyncCommon
{
    public class FTRootFolder
    {
        private FTFileSyncFolders.FTSpecialFolders type;

        private bool enabled;

        public FTFileSyncFolders.FTSpecialFolders Type
        {
            get { return type; }
            set { type = value; }
        }

        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; }
        }

        public FTRootFolder(FTFileSyncFolders.FTSpecialFolders type, bool enabled)
        {
            this.type    = type;
            this.enabled = enabled;
        }
    }
}
