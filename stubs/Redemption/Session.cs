// Stand-in for the Redemption COM library and for the Outlook profile: sessions, stores and utilities.
// The profile is a folder named by PLUG2SYNC_OUTLOOK_PROFILE (default: <application data>/Outlook);
// every *.pst file in it is a store of the profile, and Outlook.pst is the default store.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Redemption
{
    public enum rdoDefaultFolders
    {
        olFolderDeletedItems = 3, olFolderSentMail = 5, olFolderInbox = 6, olFolderCalendar = 9,
        olFolderContacts = 10, olFolderJournal = 11, olFolderNotes = 12, olFolderTasks = 13
    }

    public enum TxStoreKind { skPstAnsi = 1, skPstUnicode = 2, skPrimaryExchangeMailbox = 3, skDelegateExchangeMailbox = 4, skPublicFolders = 5 }

    public enum rdoItemType { olMailItem = 0, olAppointmentItem = 1, olContactItem = 2, olTaskItem = 3, olJournalItem = 4 }

    public enum MAPITags { }

    public class RDOSession
    {
        internal const string ProfileVariable = "PLUG2SYNC_OUTLOOK_PROFILE", DefaultStoreFile = "Outlook.pst";
        readonly List<RDOStore> stores = new List<RDOStore>();

        public bool LoggedOn { get; private set; }

        /// <summary>The Outlook version whose behaviour the stand-in follows.</summary>
        public string OutlookVersion { get { return "16.0"; } }

        /// <summary>Opens the Outlook profile: the default store (made when missing) and every other store file of the profile folder.</summary>
        public void Logon()
        {
            if (LoggedOn) return;
            string dir = Environment.GetEnvironmentVariable(ProfileVariable);
            if (string.IsNullOrEmpty(dir))
                dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook");
            Directory.CreateDirectory(dir);
            string defaultStorePath = Path.Combine(dir, DefaultStoreFile);
            stores.Clear();
            stores.Add(new RDOPstStore(this, StoreData.Open(defaultStorePath, "Outlook", true), defaultStorePath));
            foreach (var f in Directory.GetFiles(dir, "*.pst").Where(f => Path.GetFileName(f) != DefaultStoreFile).OrderBy(f => f, StringComparer.Ordinal))
                stores.Add(new RDOPstStore(this, StoreData.Open(f, null, false), f));
            LoggedOn = true;
        }

        /// <summary>Logs on to one store file only (made when missing), as its default store.</summary>
        public RDOPstStore LogonPstStore(string path, object format = null, string displayName = null, object password = null, object encryption = null)
        {
            stores.Clear();
            var s = new RDOPstStore(this, StoreData.Open(path, displayName, false), path);
            stores.Add(s);
            LoggedOn = true;
            return s;
        }

        public void Logoff()
        {
            stores.Clear();
            LoggedOn = false;
        }

        public RDOStores Stores
        {
            get
            {
                if (!LoggedOn) throw StoreData.Error(unchecked((int)0x80040111), "The session is not logged on.");
                return new RDOStores(this, stores);
            }
        }

        public RDOFolder GetDefaultFolder(rdoDefaultFolders folderType) { return Stores.DefaultStore.GetDefaultFolder(folderType); }
    }

    public class RDOSessionClass : RDOSession { }

    public class RDOStores
    {
        readonly RDOSession session;
        readonly List<RDOStore> list;
        internal RDOStores(RDOSession session, List<RDOStore> list) { this.session = session; this.list = list; }

        public int Count { get { return list.Count; } }

        /// <summary>1-based, as the COM collection.</summary>
        public RDOStore this[int index] { get { return list[index - 1]; } }

        public RDOStore DefaultStore { get { return list[0]; } }

        /// <summary>Adds a store file (made when missing) to the session; a file in the profile folder stays in the profile.</summary>
        public RDOStore AddPSTStore(string path, object format = null, string displayName = null)
        {
            var d = StoreData.Open(path, displayName, false);
            var s = list.FirstOrDefault(x => x.Data == d);
            if (s == null) list.Add(s = new RDOPstStore(session, d, path));
            return s;
        }
    }

    public interface IRDOStore
    {
        string EntryID { get; }
    }

    public class RDOStore : IRDOStore
    {
        internal readonly StoreData Data;
        readonly RDOSession session;
        internal RDOStore(RDOSession session, StoreData data) { this.session = session; Data = data; }

        public string EntryID { get { return Data.StoreEntryID; } }
        public string Name { get { return Data.Contents.Name; } }
        public bool Default { get { return session.LoggedOn && session.Stores.DefaultStore.Data == Data; } }
        public TxStoreKind StoreKind { get { return TxStoreKind.skPstUnicode; } }
        public RDOSession Session { get { return session; } }
        public RDOFolder RootFolder { get { return new RDOFolder2(this, Data.Contents.RootId); } }
        public RDOFolder IPMRootFolder { get { return new RDOFolder2(this, Data.Contents.IpmRootId); } }

        public RDOFolder GetDefaultFolder(rdoDefaultFolders folderType)
        {
            Data.Touch();
            string id;
            if (!Data.Contents.Defaults.TryGetValue((int)folderType, out id)) throw StoreData.Error(StoreData.NotFound, "The store has no default folder " + folderType);
            return new RDOFolder2(this, id);
        }

        public RDOFolder GetFolderFromID(string entryID)
        {
            Data.Touch();
            Data.Folder(entryID);
            return new RDOFolder2(this, entryID);
        }

        public RDOMail GetMessageFromID(string entryID)
        {
            Data.Touch();
            lock (Data)
            {
                ItemRec r;
                if (entryID == null || !Data.Contents.Items.TryGetValue(entryID, out r)) throw StoreData.Error(StoreData.NotFound, "The message was not found: " + entryID);
                return new RDOMail(this, r.Id, r.FolderId, r.Hidden, new Dictionary<int, object>(r.Props), true);
            }
        }

        // Store notifications: raised for changes made through any session of this process, and for
        // changes that another process saves into the store file (noticed by watching the file).
        public event RDOStoreEntryEventHandler OnMessageCreated { add { Data.OnMessageCreated += value; Data.Watch(); } remove { Data.OnMessageCreated -= value; } }
        public event RDOStoreEntryEventHandler OnMessageModified { add { Data.OnMessageModified += value; Data.Watch(); } remove { Data.OnMessageModified -= value; } }
        public event RDOStoreDeletedExEventHandler OnMessageDeletedEx { add { Data.OnMessageDeletedEx += value; Data.Watch(); } remove { Data.OnMessageDeletedEx -= value; } }
        public event RDOStoreMovedExEventHandler OnMessageMovedEx { add { Data.OnMessageMovedEx += value; Data.Watch(); } remove { Data.OnMessageMovedEx -= value; } }
        public event RDOStoreEntryEventHandler OnFolderCreated { add { Data.OnFolderCreated += value; Data.Watch(); } remove { Data.OnFolderCreated -= value; } }
        public event RDOStoreEntryEventHandler OnFolderModified { add { Data.OnFolderModified += value; Data.Watch(); } remove { Data.OnFolderModified -= value; } }
        public event RDOStoreEntryEventHandler OnFolderDeleted { add { Data.OnFolderDeleted += value; Data.Watch(); } remove { Data.OnFolderDeleted -= value; } }
        public event RDOStoreMovedExEventHandler OnFolderMovedEx { add { Data.OnFolderMovedEx += value; Data.Watch(); } remove { Data.OnFolderMovedEx -= value; } }
        // Nothing in this stand-in copies a whole message or folder, and a copy saved by another
        // process shows as a creation, so these two are never raised.
        public event RDOStoreEntryEventHandler OnMessageCopied { add { Data.OnMessageCopied += value; } remove { Data.OnMessageCopied -= value; } }
        public event RDOStoreEntryEventHandler OnFolderCopied { add { Data.OnFolderCopied += value; } remove { Data.OnFolderCopied -= value; } }
    }

    public class RDOPstStore : RDOStore
    {
        internal RDOPstStore(RDOSession session, StoreData data, string path) : base(session, data) { PstPath = path; }
        public string PstPath { get; }
    }

    public class MAPIUtils
    {
        /// <summary>Hex text of a binary value (byte array or array of bytes), e.g. an entry ID.</summary>
        public string HrArrayToString(object value)
        {
            return string.Concat(((Array)value).Cast<object>().Select(b => Convert.ToByte(b).ToString("X2")));
        }

        public DateTime HrLocalToGMT(DateTime value)
        {
            return TimeZoneInfo.ConvertTimeToUtc(DateTime.SpecifyKind(value, DateTimeKind.Local), TimeZoneInfo.Local);
        }
    }

    public class MAPIUtilsClass : MAPIUtils { }
}
