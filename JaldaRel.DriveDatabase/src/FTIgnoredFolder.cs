/*
 * Holds a folder's entry ID together with two flags, whether it is ignored and whether it is
 * synchronized, as plain mutable properties with no validation or database access of its own.
 */
using JaldaRel.FileSync.Data;
using System.Data.Sql;

namespace JaldaRel.DriveDatabase
{
    public class FTIgnoredFolder
    {
        #region Members
        private string entryID;
        private bool isIgnored;
        private bool isSynchronized;
        #endregion

        #region Properties
        public string EntryID
        {
            get{ return entryID; }
            set{ entryID = value; }
        }
        public bool IsIgnored
        {
            get{ return isIgnored; }
            set{ isIgnored = value; }
        }
        public bool IsSynchronized
        {
            get{ return isSynchronized; }
            set{ isSynchronized = value; }
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Leaves isSynchronized at the bool default of false, so use the three-argument
        /// constructor when the synchronized state is known.
        /// </summary>
        public FTIgnoredFolder(string entryID, bool isIgnored)
        {
            this.entryID = entryID;
            this.isIgnored = isIgnored;
        }

        public FTIgnoredFolder(string entryID, bool isIgnored, bool synchronized)
        {
            this.entryID = entryID;
            this.isIgnored = isIgnored;
            this.isSynchronized = synchronized;
        }
        #endregion
    }
}
