// Stand-in for the Redemption COM library and Outlook's message stores: folders, folder and item
// collections, and messages. Folder changes are saved at once; a message's changes on Save.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace Redemption
{
    /// <summary>
    /// Models Redemption's folders, folder and item collections, and messages as light handles over
    /// one shared in-memory StoreData record per store, holding only an ID and re-reading that
    /// record on each access. Folder changes (rename, add, delete, move) run inside data.Change,
    /// take effect at once and raise their folder notification there. A message instead edits its
    /// own property dictionary and reaches the store, with a MessageCreated or MessageModified
    /// notification, only when Save is called.
    /// </summary>
    public interface IRDOFolder
    {
        string EntryID { get; }
        string Name { get; set; }
        string FolderPath { get; }
        rdoItemType DefaultItemType { get; }
        string DefaultMessageClass { get; }
        RDOFolders Folders { get; }
        RDOItems Items { get; }
        RDOItems HiddenItems { get; }
        RDOFolder Parent { get; }
        RDOStore Store { get; }
        void Delete();
        void MoveTo(RDOFolder destination);
        int GetIDsFromNames(string guid, int id);
        int GetIDsFromNames(string guid, string name);
    }

    public class RDOFolder : IRDOFolder
    {
        readonly RDOStore store;
        readonly StoreData data;
        readonly string id;
        internal RDOFolder(RDOStore store, string id) { this.store = store; data = store.Data; this.id = id; }

        FolderRec Rec { get { return data.Folder(id); } }
        object[] Kind { get { return StoreData.Kinds.FirstOrDefault(k => (string)k[0] == Rec.ContainerClass) ?? StoreData.Kinds[0]; } }

        public string EntryID { get { return id; } }
        public RDOStore Store { get { return store; } }
        public rdoItemType DefaultItemType { get { return (rdoItemType)(int)Kind[2]; } }
        public string DefaultMessageClass { get { return (string)Kind[1]; } }

        public string Name
        {
            get { return Rec.Name; }
            set
            {
                data.Change(ev =>
                {
                    var f = Rec;
                    if (f.Name == value) return 0;
                    if (f.ParentId != null && data.Child(f.ParentId, value) != null) throw StoreData.Error(StoreData.Collision, "A folder named " + value + " already exists.");
                    f.Name = value;
                    data.Notify(ev, "FolderModified", id);
                    return 0;
                });
            }
        }

        /// <summary>\\Store\Folder\Sub, with %, / and \ in names written as %25, %2F and %5C.</summary>
        public string FolderPath
        {
            get
            {
                string path = "";
                for (var f = Rec; f.Id != data.Contents.IpmRootId && f.ParentId != null; f = data.Folder(f.ParentId))
                    path = "\\" + Escape(f.Name) + path;
                return "\\\\" + Escape(data.Contents.Name) + path;
            }
        }

        static string Escape(string name) { return name.Replace("%", "%25").Replace("/", "%2F").Replace("\\", "%5C"); }

        public RDOFolder Parent { get { string p = Rec.ParentId; return p == null ? null : new RDOFolder2(store, p); } }
        public RDOFolders Folders { get { data.Touch(); data.Folder(id); return new RDOFolders(store, id); } }
        public RDOItems Items { get { data.Touch(); data.Folder(id); return new RDOItems(store, id, false); } }
        public RDOItems HiddenItems { get { data.Touch(); data.Folder(id); return new RDOItems(store, id, true); } }

        /// <summary>Deletes the folder with its subfolders and items.</summary>
        public void Delete()
        {
            data.Change(ev =>
            {
                var f = Rec;
                foreach (var sub in data.Contents.Folders.Keys.Where(k => data.IsInside(k, id)).ToList())
                {
                    foreach (var i in data.Contents.Items.Values.Where(i => i.FolderId == sub).ToList()) data.Contents.Items.Remove(i.Id);
                    data.Contents.Folders.Remove(sub);
                }
                data.Notify(ev, "FolderDeleted", id);
                return 0;
            });
        }

        public void MoveTo(RDOFolder destination)
        {
            if (destination.data != data) throw new NotSupportedException("Folders move only within their store.");
            data.Change(ev =>
            {
                var f = Rec;
                string old = f.ParentId, to = destination.Rec.Id;
                if (old == to) return 0;
                if (data.IsInside(to, id)) throw StoreData.Error(unchecked((int)0x80040119), "A folder cannot move into itself.");
                if (data.Child(to, f.Name) != null) throw StoreData.Error(StoreData.Collision, "A folder named " + f.Name + " already exists there.");
                f.ParentId = to;
                data.Notify(ev, "FolderMoved", id, old, to);
                return 0;
            });
        }

        public int GetIDsFromNames(string guid, int id) { return data.NamedId(guid, id) << 16; }
        public int GetIDsFromNames(string guid, string name) { return data.NamedId(guid, name) << 16; }
    }

    /// <summary>Every folder handed out is an RDOFolder2.</summary>
    public class RDOFolder2 : RDOFolder
    {
        internal RDOFolder2(RDOStore store, string id) : base(store, id) { }
    }

    public class RDOFolders
    {
        readonly RDOStore store;
        readonly string parentId;
        MAPITable table;
        internal RDOFolders(RDOStore store, string parentId) { this.store = store; this.parentId = parentId; }

        public int Count { get { lock (store.Data) return store.Data.Children(parentId).Count(); } }

        /// <summary>By 1-based position (in the order of MAPITable, e.g. after its Sort) or by name (Nothing when absent).</summary>
        public RDOFolder this[object index]
        {
            get
            {
                if (index is string name)
                {
                    var f = store.Data.Child(parentId, name);
                    return f == null ? null : new RDOFolder2(store, f.Id);
                }
                return new RDOFolder2(store, (string)MAPITable.Ordered()[Convert.ToInt32(index) - 1].Key);
            }
        }

        /// <summary>Adds a folder; the type is a container or message class, or an olDefaultFolders number.</summary>
        public RDOFolder Add(string name, object type = null)
        {
            string cls = "IPF.Note";
            if (type is string s)
                cls = (string)(StoreData.Kinds.FirstOrDefault(k => (string)k[0] == s || (string)k[1] == s) ?? StoreData.Kinds[0])[0];
            else if (type != null && !(type is System.Reflection.Missing))
                cls = (string)(StoreData.Kinds.FirstOrDefault(k => (int)k[3] == Convert.ToInt32(type)) ?? StoreData.Kinds[0])[0];
            var data = store.Data;
            string id = data.Change(ev =>
            {
                data.Folder(parentId);
                if (data.Child(parentId, name) != null) throw StoreData.Error(StoreData.Collision, "A folder named " + name + " already exists.");
                var f = data.AddFolder(parentId, name, cls);
                data.Notify(ev, "FolderCreated", f.Id);
                return f.Id;
            });
            return new RDOFolder2(store, id);
        }

        public MAPITable MAPITable
        {
            get
            {
                var data = store.Data;
                return table ?? (table = new MAPITable(() => data.Children(parentId).Select(f => new MAPITable.Row(f.Id, tag =>
                {
                    switch ((int)((uint)tag >> 16))
                    {
                        case StoreData.PR_ENTRYID: return StoreData.Hex(f.Id).Cast<object>().ToArray();
                        case StoreData.PR_DISPLAY_NAME: return f.Name;
                        case StoreData.PR_CONTAINER_CLASS: return f.ContainerClass;
                        case StoreData.PR_OBJECT_TYPE: return 3;
                        default: return null;
                    }
                })), data));
            }
        }
    }

    public class RDOItems : IEnumerable
    {
        readonly RDOStore store;
        readonly string folderId;
        readonly bool hidden;
        internal RDOItems(RDOStore store, string folderId, bool hidden) { this.store = store; this.folderId = folderId; this.hidden = hidden; }

        List<ItemRec> Recs()
        {
            lock (store.Data) return store.Data.Contents.Items.Values.Where(i => i.FolderId == folderId && i.Hidden == hidden).OrderBy(i => i.Id, StringComparer.Ordinal).ToList();
        }

        public int Count { get { return Recs().Count; } }

        /// <summary>A new message of the given class in this folder; it is stored by its Save.</summary>
        public RDOMail Add(object type = null)
        {
            var data = store.Data;
            DateTime now = DateTime.UtcNow;
            var props = new Dictionary<int, object>
            {
                { StoreData.PR_MESSAGE_CLASS, type as string ?? "IPM.Note" }, { StoreData.PR_MESSAGE_FLAGS, 9 },
                { StoreData.PR_SENSITIVITY, 0 }, { StoreData.PR_CREATION_TIME, now }, { StoreData.PR_LAST_MODIFICATION_TIME, now },
            };
            lock (data) { data.Folder(folderId); return new RDOMail(store, data.NewId(), folderId, hidden, props, false); }
        }

        public MAPITable MAPITable
        {
            get
            {
                var data = store.Data;
                return new MAPITable(() => Recs().Select(i => new MAPITable.Row(i.Id, tag => data.ItemProp(i.Id, i.Props, tag))), data);
            }
        }

        public IEnumerator GetEnumerator()
        {
            return Recs().Select(r => new RDOMail(store, r.Id, r.FolderId, r.Hidden, new Dictionary<int, object>(r.Props), true)).GetEnumerator();
        }
    }

    /// <summary>A message of any class. It works on its own copy of the properties until Save.</summary>
    public class RDOMail
    {
        readonly RDOStore store;
        readonly StoreData data;
        readonly string id, folderId;
        readonly bool hidden;
        readonly Dictionary<int, object> props;
        bool saved;

        internal RDOMail(RDOStore store, string id, string folderId, bool hidden, Dictionary<int, object> props, bool saved)
        {
            this.store = store; data = store.Data; this.id = id; this.folderId = folderId; this.hidden = hidden; this.props = props; this.saved = saved;
        }

        /// <summary>A property by tag: Nothing when missing; binary values as an Object array.</summary>
        [IndexerName("Fields")]
        public object this[object tag]
        {
            get { return data.ItemProp(id, props, Convert.ToInt32(tag)); }
            set
            {
                int t = Convert.ToInt32(tag), pid = (int)((uint)t >> 16);
                if (value == null) props.Remove(pid); else props[pid] = StoreData.ToType(t, value);
            }
        }

        object Get(int pid) { object v; props.TryGetValue(pid, out v); return v; }
        int Flags { get { return Convert.ToInt32(Get(StoreData.PR_MESSAGE_FLAGS) ?? 0); } set { props[StoreData.PR_MESSAGE_FLAGS] = value; } }
        static DateTime Local(object v) { return v is DateTime d ? (d.Kind == DateTimeKind.Local ? d : DateTime.SpecifyKind(d, DateTimeKind.Utc).ToLocalTime()) : default(DateTime); }

        public string EntryID { get { return id; } }
        public string MessageClass { get { return (string)Get(StoreData.PR_MESSAGE_CLASS); } set { props[StoreData.PR_MESSAGE_CLASS] = value; } }
        public string Subject { get { return (string)Get(StoreData.PR_SUBJECT); } set { props[StoreData.PR_SUBJECT] = value; } }
        public int Sensitivity { get { return Convert.ToInt32(Get(StoreData.PR_SENSITIVITY) ?? 0); } set { props[StoreData.PR_SENSITIVITY] = value; } }
        public bool UnRead { get { return (Flags & 1) == 0; } set { Flags = value ? Flags & ~1 : Flags | 1; } }
        public bool Sent { get { return (Flags & 8) == 0; } set { Flags = value ? Flags & ~8 : Flags | 8; } }
        public DateTime SentOn { get { return Local(Get(StoreData.PR_CLIENT_SUBMIT_TIME)); } set { props[StoreData.PR_CLIENT_SUBMIT_TIME] = value.ToUniversalTime(); } }
        public DateTime LastModificationTime { get { return Local(Get(StoreData.PR_LAST_MODIFICATION_TIME)); } }

        /// <summary>The task status (named property TaskStatus), 0 when not set.</summary>
        public int Status { get { return Convert.ToInt32(Get(data.NamedId("{00062003-0000-0000-C000-000000000046}", 0x8101)) ?? 0); } }

        /// <summary>Copies every property but the EntryID onto another message; named properties are matched by name.</summary>
        public void CopyTo(object target)
        {
            var t = (RDOMail)target;
            foreach (var kv in props)
            {
                string name = kv.Key >= 0x8000 && t.data != data ? data.NameOf(kv.Key) : null;
                t.props[name == null ? kv.Key : t.data.IdOfName(name)] = kv.Value is Array a ? a.Clone() : kv.Value;
            }
        }

        /// <summary>Stores the message and sets its last-modification time.</summary>
        public void Save()
        {
            props[StoreData.PR_LAST_MODIFICATION_TIME] = DateTime.UtcNow;
            data.Change(ev =>
            {
                ItemRec r;
                if (!data.Contents.Items.TryGetValue(id, out r))
                {
                    data.Folder(folderId);
                    data.Contents.Items[id] = r = new ItemRec { Id = id, FolderId = folderId, Hidden = hidden };
                    data.Notify(ev, "MessageCreated", id);
                }
                else data.Notify(ev, "MessageModified", id);
                r.Props = new Dictionary<int, object>(props);
                saved = true;
                return 0;
            });
        }

        /// <summary>Deletes the message; with flags 1 it moves to the store's Deleted Items instead (unless it is there already).</summary>
        public void Delete(object flags = null)
        {
            if (!saved) return;
            data.Change(ev =>
            {
                ItemRec r;
                if (!data.Contents.Items.TryGetValue(id, out r)) throw StoreData.Error(StoreData.NotFound, "The message was not found: " + id);
                string deleted;
                if (Convert.ToInt32(flags ?? 0) == 1 && data.Contents.Defaults.TryGetValue((int)rdoDefaultFolders.olFolderDeletedItems, out deleted) && r.FolderId != deleted)
                {
                    string old = r.FolderId;
                    r.FolderId = deleted;
                    data.Notify(ev, "MessageMoved", id, old, deleted);
                }
                else
                {
                    data.Contents.Items.Remove(id);
                    data.Notify(ev, "MessageDeleted", id, r.FolderId);
                }
                return 0;
            });
        }
    }
}
