/*
 * Holds one recorded file-system change: what happened, the file's name and path, a previous name
 * and path, its length and when the record was made. Both constructors stamp DateAdded with the
 * local time of creation, which the wait checks in FTFileSyncFiles measure from, and every field
 * stays settable afterwards.
 */
using System;

namespace JaldaRel.FileSyncCommon
{
    public class FTFileSystemInfo
    {
        #region Public enum members

        public enum FTAction
        {
            Create,
            Change,
            Delete,
            Rename
        }

        #endregion

        #region Private members

        private FTAction action;
        /// <summary>
        /// Neither constructor sets this, so a new record starts with Pending false.
        /// </summary>
        private bool pending;
        private string name;
        private string oldName;
        private string fullPath;
        private string oldFullPath;
        /// <summary>
        /// Local time, not UTC, which matches the DateTime.Now subtraction in the wait checks.
        /// </summary>
        private DateTime dateAdded;
        private long length;

        #endregion

        #region Accessors

        public FTAction Action
        {
            get { return action; }
            set { action = value; }
        }
        public bool Pending
        {
            get { return pending; }
            set { pending = value; }
        }
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        public string OldName
        {
            get { return oldName; }
            set { oldName = value; }
        }
        public string FullPath
        {
            get { return fullPath; }
            set { fullPath = value; }
        }
        public string OldFullPath
        {
            get { return oldFullPath; }
            set { oldFullPath = value; }
        }
        public DateTime DateAdded
        {
            get { return dateAdded; }
            set { dateAdded = value; }
        }
        public long Length
        {
            get { return length; }
            set { length = value; }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// For changes without a previous name, OldName and OldFullPath stay null.
        /// </summary>
        public FTFileSystemInfo(string name, string fullPath, FTAction action, long length)
        {
            this.name = name;
            this.fullPath = fullPath;
            this.action = action;
            this.dateAdded = DateTime.Now;
            this.length = length;
        }

        /// <summary>
        /// Carries both the new and the previous name and path.
        /// </summary>
        public FTFileSystemInfo(string name, string oldName, string fullPath, string oldFullPath, FTAction action, long length)
        {
            this.name = name;
            this.oldName = oldName;
            this.fullPath = fullPath;
            this.oldFullPath = oldFullPath;
            this.action = action;
            this.dateAdded = DateTime.Now;
            this.length = length;
        }
        #endregion
    }
}
