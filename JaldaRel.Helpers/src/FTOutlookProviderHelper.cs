using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;
using Redemption;

namespace JaldaRel.Helpers
{
    public static class FTOutlookProviderHelper
    {
        private const int PR_ENTRYID = 0x0FFF0102;
        private const int PR_LAST_MODIFICATION_TIME = 0x30080040;
        private const int PR_MESSAGE_FLAGS = 0x0E070003;
        private static readonly List<string> lockedItems = new List<string>();

        /// <summary>True while a full sync runs.</summary>
        public static bool SyncInProgres { get; set; }

        /// <summary>Whether the instant-sync watchers stay on during a full sync; no option of the program turns this on.</summary>
        public static bool IsAdvancedPushEnabled()
        {
            return false;
        }

        /// <summary>Hash of the filter and of every item's entry ID, modification time and flags; it changes when any item of the folder changes.</summary>
        public static string GetFolderHash(RDOFolder folder, string filterHash)
        {
            MAPITable table = folder.Items.MAPITable;
            table.Columns = new int[] { PR_ENTRYID, PR_LAST_MODIFICATION_TIME, PR_MESSAGE_FLAGS };
            table.Sort(PR_ENTRYID, false);
            table.GoToFirst();
            MAPIUtils utils = new MAPIUtilsClass();
            StringBuilder text = new StringBuilder(filterHash);
            for (Array row = table.GetRow(); row != null; row = table.GetRow())
            {
                object time = row.GetValue(1);
                text.Append(utils.HrArrayToString(row.GetValue(0))).Append('|')
                    .Append(time is DateTime ? ((DateTime)time).Ticks : time).Append('|').Append(row.GetValue(2)).Append(';');
            }
            byte[] data = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(text.ToString()));
            return BitConverter.ToString(data).Replace("-", "");
        }

        public static bool GetIsExchange(RDOFolder folder)
        {
            return GetIsExchange(folder.Store);
        }

        public static bool GetIsExchange(RDOStore store)
        {
            return store.StoreKind == TxStoreKind.skPrimaryExchangeMailbox
                || store.StoreKind == TxStoreKind.skDelegateExchangeMailbox
                || store.StoreKind == TxStoreKind.skPublicFolders;
        }

        /// <summary>Registers an item that the sync itself is about to write into the PC store.</summary>
        public static void AddLockedItem(string entryID)
        {
            lock (lockedItems)
                lockedItems.Add(entryID);
        }

        /// <summary>True once for an item that the sync registered: the instant agent then skips its notification.</summary>
        public static bool RemoveLockedItem(string entryID)
        {
            lock (lockedItems)
                return lockedItems.Remove(entryID);
        }

        /// <summary>"\\Store\A\B" gives "\A\B": the path below the store, so paths of two stores compare.</summary>
        public static string PathWithoutTopName(string path)
        {
            if (string.IsNullOrEmpty(path))
                return path;
            string withoutSlashes = path.TrimStart('\\');
            int index = withoutSlashes.IndexOf('\\');
            return index < 0 ? string.Empty : withoutSlashes.Substring(index);
        }

        /// <summary>The olDefaultFolders number of the folder kind that holds items of the message class.</summary>
        public static object GetRdoFolderTypeFromItemType(string messageClass)
        {
            string cls = messageClass ?? string.Empty;
            if (cls.StartsWith("IPM.Appointment", StringComparison.OrdinalIgnoreCase))
                return (int)rdoDefaultFolders.olFolderCalendar;
            if (cls.StartsWith("IPM.Contact", StringComparison.OrdinalIgnoreCase) || cls.StartsWith("IPM.DistList", StringComparison.OrdinalIgnoreCase))
                return (int)rdoDefaultFolders.olFolderContacts;
            if (cls.StartsWith("IPM.Task", StringComparison.OrdinalIgnoreCase))
                return (int)rdoDefaultFolders.olFolderTasks;
            if (cls.StartsWith("IPM.Activity", StringComparison.OrdinalIgnoreCase))
                return (int)rdoDefaultFolders.olFolderJournal;
            if (cls.StartsWith("IPM.StickyNote", StringComparison.OrdinalIgnoreCase))
                return (int)rdoDefaultFolders.olFolderNotes;
            return (int)rdoDefaultFolders.olFolderInbox;
        }
    }
}
