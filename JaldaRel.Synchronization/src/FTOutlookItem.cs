/*
 * Holds one recorded change to an Outlook item or folder: the item's entry ID, its store ID, the
 * kind of change and, for moves, parent entry IDs. Each constructor fills a different subset of
 * fields, and any field not passed stays null until set through its property.
 */
namespace JaldaRel.Synchronization
{
    /// <summary>
    /// Utility object to cache outlook item changes
    /// </summary>
    public class FTOutlookItem
    {
        private string entryID;
        public string EntryID
        {
            get { return entryID; }
            set { entryID = value; }
        }

        private string oldParentEntryID;
        public string OldParentEntryID
        {
            get { return oldParentEntryID; }
            set { oldParentEntryID = value; }
        }

        /// <summary>
        /// Only the five-argument constructor assigns this, so after either shorter constructor it
        /// is null and must be checked before use.
        /// </summary>
        private string newParentEntryID;
        public string NewParentEntryID
        {
            get { return newParentEntryID; }
            set { newParentEntryID = value; }
        }

        /// <summary>
        /// Only one store ID is kept, even by the five-argument constructor that takes both old and
        /// new parents.
        /// </summary>
        private string storeID;
        public string StoreID
        {
            get { return storeID; }
            set { storeID = value; }
        }

        private FTOutlookItemChangeType changeType;
        public FTOutlookItemChangeType ChangeType
        {
            get { return changeType; }
            set { changeType = value; }
        }

        /// <summary>
        /// constructor copy, created, deleted 
        /// </summary>
        public FTOutlookItem( string entryID, string storeID, FTOutlookItemChangeType changeType )
        {
            // The fields are assigned directly, with no null or empty checks, so any input is
            // stored as given.
            this.entryID = entryID;
            this.storeID = storeID;
            this.changeType = changeType;
        }

        /// <summary>
        /// constructor move
        /// </summary>
        public FTOutlookItem( string entryID, string oldParentEntryID, string storeID, FTOutlookItemChangeType changeType )
        {
            this.entryID = entryID;
            this.oldParentEntryID = oldParentEntryID;
            this.storeID = storeID;
            this.changeType = changeType;
        }

        /// <summary>
        /// constructor for move across store
        /// </summary>
        public FTOutlookItem(string entryID, string oldParentEntryID, string newParentEntryID, string storeID, FTOutlookItemChangeType changeType )
        {
            this.entryID = entryID;
            this.oldParentEntryID = oldParentEntryID;
            this.newParentEntryID = newParentEntryID;
            this.storeID = storeID;
            this.changeType = changeType;
        }
    }

    /// <summary>
    /// specifies the possible change types of a outlook item
    /// </summary>
    public enum FTOutlookItemChangeType
    {
        /// <summary>
        /// Members have no explicit values, so ItemCopied is 0 and the default for this type, and
        /// FolderMoved is 9. Reordering or inserting members changes these integers.
        /// </summary>
        ItemCopied,
        ItemCreated,
        ItemDeleted,
        ItemModified,
        ItemMoved,
        FolderCopied,
        FolderCreated,
        FolderDeleted,
        FolderModified,
        FolderMoved
    }
}
