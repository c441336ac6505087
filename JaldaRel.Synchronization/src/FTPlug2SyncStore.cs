/*
 * Relays change notifications from Redemption RDOStore objects to subscribers of this class. Each
 * constructor attaches the private FtStore_ handlers to the events of the stores it receives.
 * Every handler then raises the matching public event with a store ID appended. That ID is always
 * computed by FTOutlookProvider.GetStoreID from the leftStore field at the moment the notification
 * arrives. Stores assigned later through the LeftStore or RightStore properties are not
 * subscribed; only constructor arguments are joined.
 */
using JaldaRel.Helpers;
using JaldaRel.Log;
using Redemption;
using JaldaRel.Utils;
using JaldaRel.DriveDatabase;

namespace JaldaRel.Synchronization
{
    public class FTPlug2SyncStore
    {
        #region Delegates

        /// <summary>
        /// Each delegate repeats the signature of the matching RDOStore notification and adds a
        /// trailing storeID string. Folder deletion carries no parent entry ID, unlike message
        /// deletion.
        /// </summary>
        public delegate void OnMessageCopiedEventHandler(string entryID, string storeID);

        public delegate void OnMessageCreatedEventHandler(string entryID, string storeID);

        public delegate void OnMessageDeletedExEventHandler(string entryID, string parentEntryID, string storeID);

        public delegate void OnMessageModifiedEventHandler(string entryID, string storeID);

        public delegate void OnMessageMovedExEventHandler(string entryID, string oldParentEntryId,
            string newParentEntryID, string storeID);
        

        public delegate void OnFolderCopiedEventHandler(string entryID, string storeID);

        public delegate void OnFolderCreatedEventHandler(string entryID, string storeID);

        public delegate void OnFolderDeletedEventHandler(string entryID, string storeID);

        public delegate void OnFolderModifiedEventHandler(string entryID, string storeID);

        public delegate void OnFolderMovedExEventHandler(string entryID, string oldParentEntryId,
            string newParentEntryID, string storeID);
        #endregion

        #region Events

        public event OnMessageCopiedEventHandler OnMessageCopied;

        public event OnMessageCreatedEventHandler OnMessageCreated;

        public event OnMessageDeletedExEventHandler OnMessageDeletedEx;

        public event OnMessageModifiedEventHandler OnMessageModified;

        public event OnMessageMovedExEventHandler OnMessageMovedEx;
        

        public event OnFolderCopiedEventHandler OnFolderCopied;

        public event OnFolderCreatedEventHandler OnFolderCreated;

        public event OnFolderDeletedEventHandler OnFolderDeleted;

        public event OnFolderModifiedEventHandler OnFolderModified;

        public event OnFolderMovedExEventHandler OnFolderMovedEx;
        #endregion

        #region Private members

        private RDOStore leftStore;
        private RDOStore rightStore;
        private string rightPstPath;
        private RDOSession rightSession;
        private string deletedFolderEntryID;

        #endregion

        #region Public properties

        public RDOStore LeftStore
        {
            get { return leftStore; }
            // Assigning a store here neither attaches handlers to the new store nor detaches them
            // from the old one. It only changes what the handlers read, so a new leftStore changes
            // the store ID sent with every later event.
            set { leftStore = value; }
        }

        public RDOStore RightStore
        {
            get { return rightStore; }
            // Replacing the right store likewise leaves the event wiring unchanged, because
            // JoinStore runs only from the constructors.
            set { rightStore = value; }
        }

        public string RightPstPath
        {
            get { return rightPstPath; }
            set { rightPstPath = value; }
        }

        public RDOSession RightSession
        {
            get { return rightSession; }
            set { rightSession = value; }
        }

        public string DeletedFolderEntryID
        {
            get { return deletedFolderEntryID; }
            set { deletedFolderEntryID = value; }
        }
        #endregion

        #region Constructor

        /// <summary>
        /// Joins both stores, so notifications from either one reach the same public events. A null
        /// rightStore is skipped by JoinStore.
        /// </summary>
        public FTPlug2SyncStore(RDOStore leftStore, RDOStore rightStore, RDOSession rightSession)
        {
            
            this.leftStore = leftStore;
            this.rightStore = rightStore;
            this.rightSession = rightSession;
            JoinStore(leftStore);
            JoinStore(rightStore);
        }

        /// <summary>
        /// Joins only the left store and simply keeps the PST path. rightStore and rightSession
        /// stay null, so this instance relays no right-side notifications.
        /// </summary>
        public FTPlug2SyncStore(RDOStore leftStore, string rightPstPath)
        {
            
            this.leftStore = leftStore;
            this.rightPstPath = rightPstPath;
            JoinStore(leftStore);
        }

        // The store's notifications reach the handlers below, which raise them for this pair
        private void JoinStore(RDOStore store)
        {
            // This guard lets a constructor receive a missing store without failing when it
            // subscribes to that store's events.
            if (store == null)
            {
                return;
            }
            store.OnMessageCopied += FtStore_OnMessageCopied;
            store.OnMessageCreated += FtStore_OnMessageCreated;
            store.OnMessageDeletedEx += FtStore_OnMessageDeletedEx;
            store.OnMessageModified += FtStore_OnMessageModified;
            store.OnMessageMovedEx += FtStore_OnMessageMovedEx;
            store.OnFolderCopied += FtStore_OnFolderCopied;
            store.OnFolderCreated += FtStore_OnFolderCreated;
            store.OnFolderDeleted += FtStore_OnFolderDeleted;
            store.OnFolderModified += FtStore_OnFolderModified;
            store.OnFolderMovedEx += FtStore_OnFolderMovedEx;
        }
        #endregion

        #region Events

        /// <summary>
        /// Every handler below has the same shape: if no one has subscribed to the public event,
        /// the notification is dropped; otherwise its arguments are forwarded in order, followed by
        /// the store ID. For example, moving folder F from parent A to parent B becomes
        /// OnFolderMovedEx(F, A, B, the ID of leftStore).
        /// </summary>
        private void FtStore_OnFolderMovedEx(string entryID, string oldParentEntryId, string newParentEntryID)
        {
            // Testing for null first prevents a NullReferenceException when the event has no
            // subscribers.
            if (OnFolderMovedEx != null)
            {
                this.OnFolderMovedEx(entryID, oldParentEntryId, newParentEntryID,
                    FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        private void FtStore_OnFolderModified(string entryID)
        {
            if (OnFolderModified != null)
            {
                this.OnFolderModified(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        /// <summary>
        /// Folder deletion arrives with only the entry ID, so subscribers get no parent with which
        /// to locate the folder.
        /// </summary>
        private void FtStore_OnFolderDeleted(string entryID)
        {
            if (OnFolderDeleted != null)
            {
                this.OnFolderDeleted(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        private void FtStore_OnFolderCreated(string entryID)
        {
            if (OnFolderCreated != null)
            {
                this.OnFolderCreated(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        private void FtStore_OnFolderCopied(string entryID)
        {
            if (OnFolderCopied != null)
            {
                this.OnFolderCopied(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        /// <summary>
        /// Message moves keep the old and new parent IDs in the order the store supplies them.
        /// </summary>
        private void FtStore_OnMessageMovedEx(string entryID, string oldParentEntryID, string newParentEntryID)
        {
            if (OnMessageMovedEx != null)
            {
                this.OnMessageMovedEx(entryID, oldParentEntryID, newParentEntryID,
                    FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        private void FtStore_OnMessageModified(string entryID)
        {
            if (OnMessageModified != null)
            {
                this.OnMessageModified(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        /// <summary>
        /// Message deletion keeps the parent entry ID, which is passed before the store ID.
        /// </summary>
        private void FtStore_OnMessageDeletedEx(string entryID, string parentEntryID)
        {
            if (OnMessageDeletedEx != null)
            {
                this.OnMessageDeletedEx(entryID, parentEntryID,
                    FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        private void FtStore_OnMessageCreated(string entryID)
        {
            if (OnMessageCreated != null)
            {
                this.OnMessageCreated(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }

        /// <summary>
        /// Copy notifications pass on only the entry ID given by the store, together with the ID of
        /// the left store.
        /// </summary>
        private void FtStore_OnMessageCopied(string entryID)
        {
            if (OnMessageCopied != null)
            {
                this.OnMessageCopied(entryID, FTOutlookProvider.GetStoreID(leftStore));
            }
        }
        #endregion


    }
}
