// Stand-in for the Redemption COM library and for Outlook's message stores (PST files).
// A message store is one file in this stand-in's own format; this file holds its contents,
// reads and writes it, shares one open copy among all sessions of a process, and raises the
// store notifications for changes made here or saved into the file by another process.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;

namespace Redemption
{
    internal class FolderRec
    {
        public string Id, ParentId, Name, ContainerClass;
    }

    internal class ItemRec
    {
        public string Id, FolderId;
        public bool Hidden;
        public Dictionary<int, object> Props = new Dictionary<int, object>();
    }

    /// <summary>The contents of one store file.</summary>
    internal class StoreContents
    {
        public string Guid, Name, RootId, IpmRootId;
        public Dictionary<int, string> Defaults = new Dictionary<int, string>();
        public List<string> Names = new List<string>();
        public Dictionary<string, FolderRec> Folders = new Dictionary<string, FolderRec>();
        public Dictionary<string, ItemRec> Items = new Dictionary<string, ItemRec>();
    }

    public delegate void RDOStoreEntryEventHandler(string EntryID);
    public delegate void RDOStoreDeletedExEventHandler(string EntryID, string ParentEntryID);
    public delegate void RDOStoreMovedExEventHandler(string EntryID, string OldParentEntryID, string NewParentEntryID);

    /// <summary>One open store file, shared by every session of the process that opens it.</summary>
    internal class StoreData
    {
        const string Magic = "P2S-MSGSTORE-1";
        internal const int NotFound = unchecked((int)0x8004010F), Collision = unchecked((int)0x80040604);
        internal const int PR_ENTRYID = 0x0FFF, PR_OBJECT_TYPE = 0x0FFE, PR_MESSAGE_CLASS = 0x001A, PR_SUBJECT = 0x0037,
            PR_NORMALIZED_SUBJECT = 0x0E1D, PR_MESSAGE_FLAGS = 0x0E07, PR_SENSITIVITY = 0x0036, PR_CLIENT_SUBMIT_TIME = 0x0039,
            PR_CREATION_TIME = 0x3007, PR_LAST_MODIFICATION_TIME = 0x3008, PR_DISPLAY_NAME = 0x3001, PR_CONTAINER_CLASS = 0x3613;

        // container class, default message class, rdoItemType, default-folder number
        internal static readonly object[][] Kinds =
        {
            new object[] { "IPF.Note", "IPM.Note", 0, 6 }, new object[] { "IPF.Appointment", "IPM.Appointment", 1, 9 },
            new object[] { "IPF.Contact", "IPM.Contact", 2, 10 }, new object[] { "IPF.Task", "IPM.Task", 3, 13 },
            new object[] { "IPF.Journal", "IPM.Activity", 4, 11 }, new object[] { "IPF.StickyNote", "IPM.StickyNote", 5, 12 },
        };

        static readonly Dictionary<string, StoreData> open = new Dictionary<string, StoreData>();
        static long lastTicks;

        public readonly string Path;
        public StoreContents Contents;
        long stampTime = -1, stampLength = -1;
        Timer poller;

        public event RDOStoreEntryEventHandler OnMessageCreated, OnMessageModified, OnFolderCreated, OnFolderModified, OnFolderDeleted;
#pragma warning disable 0067 // never raised: see RDOStore.OnMessageCopied
        public event RDOStoreEntryEventHandler OnMessageCopied, OnFolderCopied;
#pragma warning restore 0067
        public event RDOStoreDeletedExEventHandler OnMessageDeletedEx;
        public event RDOStoreMovedExEventHandler OnMessageMovedEx, OnFolderMovedEx;

        StoreData(string path) { Path = path; }

        /// <summary>Opens (or creates) the store file; a store made for an Outlook profile gets all default folders.</summary>
        public static StoreData Open(string path, string displayName, bool profileStore)
        {
            // Backslash paths (as the program builds them, run with MONO_IOMAP) name the same file as slash paths.
            string key = System.IO.Path.GetFullPath(System.IO.Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path);
            lock (open)
            {
                StoreData d;
                if (open.TryGetValue(key, out d)) return d;
                d = new StoreData(path);
                lock (d)
                {
                    if (File.Exists(path)) { d.Contents = Read(path); d.TakeStamp(path); }
                    else d.Create(string.IsNullOrEmpty(displayName) ? System.IO.Path.GetFileNameWithoutExtension(path) : displayName, profileStore);
                }
                open[key] = d;
                return d;
            }
        }

        void Create(string name, bool profileStore)
        {
            Contents = new StoreContents { Guid = System.Guid.NewGuid().ToString("N").ToUpperInvariant(), Name = name };
            Contents.RootId = AddFolder(null, "", null).Id;
            Contents.IpmRootId = AddFolder(Contents.RootId, "Top of Personal Folders", null).Id;
            Contents.Defaults[(int)rdoDefaultFolders.olFolderDeletedItems] = AddFolder(Contents.IpmRootId, "Deleted Items", "IPF.Note").Id;
            if (profileStore)
            {
                Contents.Defaults[(int)rdoDefaultFolders.olFolderInbox] = AddFolder(Contents.IpmRootId, "Inbox", "IPF.Note").Id;
                Contents.Defaults[(int)rdoDefaultFolders.olFolderSentMail] = AddFolder(Contents.IpmRootId, "Sent Items", "IPF.Note").Id;
                Contents.Defaults[(int)rdoDefaultFolders.olFolderCalendar] = AddFolder(Contents.IpmRootId, "Calendar", "IPF.Appointment").Id;
                Contents.Defaults[(int)rdoDefaultFolders.olFolderContacts] = AddFolder(Contents.IpmRootId, "Contacts", "IPF.Contact").Id;
                Contents.Defaults[(int)rdoDefaultFolders.olFolderTasks] = AddFolder(Contents.IpmRootId, "Tasks", "IPF.Task").Id;
                Contents.Defaults[(int)rdoDefaultFolders.olFolderJournal] = AddFolder(Contents.IpmRootId, "Journal", "IPF.Journal").Id;
                Contents.Defaults[(int)rdoDefaultFolders.olFolderNotes] = AddFolder(Contents.IpmRootId, "Notes", "IPF.StickyNote").Id;
            }
            Write();
        }

        public string StoreEntryID { get { return Contents.Guid + new string('0', 16); } }

        /// <summary>A new EntryID: the store's GUID and a creation time stamp, unique and in creation order.</summary>
        public string NewId()
        {
            // Entry IDs here are the store's 32-digit GUID followed by 16 hex digits of UTC ticks,
            // 48 hex digits in all. A call made in the same tick as the last one, or after the
            // clock went back, takes the last tick plus one, so IDs made in this process sort in
            // creation order. MAPI entry IDs are opaque values made by the store provider, so
            // nothing outside this stub can rely on that layout or that order.
            long t = DateTime.UtcNow.Ticks, last;
            do { last = Interlocked.Read(ref lastTicks); if (t <= last) t = last + 1; }
            while (Interlocked.CompareExchange(ref lastTicks, t, last) != last);
            return Contents.Guid + t.ToString("X16");
        }

        public FolderRec AddFolder(string parentId, string name, string containerClass)
        {
            var f = new FolderRec { Id = NewId(), ParentId = parentId, Name = name, ContainerClass = containerClass };
            Contents.Folders[f.Id] = f;
            return f;
        }

        public static COMException Error(int hr, string what) { return new COMException(what, hr); }

        public FolderRec Folder(string id)
        {
            FolderRec f;
            if (id == null || !Contents.Folders.TryGetValue(id, out f)) throw Error(NotFound, "The folder was not found: " + id);
            return f;
        }

        public IEnumerable<FolderRec> Children(string id)
        {
            return Contents.Folders.Values.Where(f => f.ParentId == id).OrderBy(f => f.Id, StringComparer.Ordinal);
        }

        public FolderRec Child(string parentId, string name)
        {
            return Children(parentId).FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public bool IsInside(string id, string ancestorId)
        {
            for (FolderRec f; id != null && Contents.Folders.TryGetValue(id, out f); id = f.ParentId)
                if (id == ancestorId) return true;
            return false;
        }

        /// <summary>The property ID (high word of the tag) of a named property, made on first use.</summary>
        public int NamedId(string guid, object name)
        {
            string key = (guid ?? "").Trim('{', '}').ToUpperInvariant() + (name is string ? "$" + name : "#" + Convert.ToInt32(name));
            int i = Contents.Names.IndexOf(key);
            if (i < 0)
                i = Change(ev =>
                {
                    int j = Contents.Names.IndexOf(key);
                    if (j < 0) { Contents.Names.Add(key); j = Contents.Names.Count - 1; }
                    return j;
                });
            return 0x8000 + i;
        }

        public string NameOf(int propId) { return propId >= 0x8000 && propId - 0x8000 < Contents.Names.Count ? Contents.Names[propId - 0x8000] : null; }

        public int IdOfName(string key)
        {
            int i = key.IndexOf('$') >= 0 ? key.IndexOf('$') : key.IndexOf('#');
            return NamedId(key.Substring(0, i), key[i] == '$' ? (object)key.Substring(i + 1) : int.Parse(key.Substring(i + 1)));
        }

        // ---- changes from other processes ----

        /// <summary>Reads the file again when another process changed it, and queues the notifications for what differs.</summary>
        public void Reload(List<Action> ev)
        {
            var fi = new FileInfo(Path);
            if (!fi.Exists || (fi.LastWriteTimeUtc.Ticks == stampTime && fi.Length == stampLength)) return;
            StoreContents reloaded;
            try { reloaded = Read(Path); } catch (IOException) { return; }
            stampTime = fi.LastWriteTimeUtc.Ticks; stampLength = fi.Length;
            var previous = Contents;
            Contents = reloaded;
            // A folder changed by another process raises at most one notification, chosen as
            // created, then moved, then modified, and the item loop below works the same way. So
            // an item that was both edited and moved raises only the move, and a change undone
            // between two reads raises nothing, unlike MAPI, which notifies each change as the
            // store makes it.
            foreach (var f in reloaded.Folders.Values)
            {
                FolderRec oldFolder;
                string id = f.Id;
                if (!previous.Folders.TryGetValue(id, out oldFolder)) ev.Add(() => OnFolderCreated?.Invoke(id));
                else if (oldFolder.ParentId != f.ParentId) { string a = oldFolder.ParentId, b = f.ParentId; ev.Add(() => OnFolderMovedEx?.Invoke(id, a, b)); }
                else if (oldFolder.Name != f.Name || oldFolder.ContainerClass != f.ContainerClass) ev.Add(() => OnFolderModified?.Invoke(id));
            }
            foreach (var id in previous.Folders.Keys.Where(k => !reloaded.Folders.ContainsKey(k)).ToList())
                ev.Add(() => OnFolderDeleted?.Invoke(id));
            foreach (var i in reloaded.Items.Values)
            {
                ItemRec oldItem;
                string id = i.Id;
                if (!previous.Items.TryGetValue(id, out oldItem)) ev.Add(() => OnMessageCreated?.Invoke(id));
                else if (oldItem.FolderId != i.FolderId) { string a = oldItem.FolderId, b = i.FolderId; ev.Add(() => OnMessageMovedEx?.Invoke(id, a, b)); }
                else if (!SameProps(oldItem.Props, i.Props)) ev.Add(() => OnMessageModified?.Invoke(id));
            }
            foreach (var oldItem in previous.Items.Values.Where(x => !reloaded.Items.ContainsKey(x.Id)).ToList())
            {
                string id = oldItem.Id, p = oldItem.FolderId;
                ev.Add(() => OnMessageDeletedEx?.Invoke(id, p));
            }
        }

        static bool SameProps(Dictionary<int, object> a, Dictionary<int, object> b)
        {
            if (a.Count != b.Count) return false;
            foreach (var kv in a)
            {
                object v;
                if (!b.TryGetValue(kv.Key, out v)) return false;
                if (kv.Value is Array || v is Array)
                {
                    if (!(kv.Value is Array x && v is Array y) || !x.Cast<object>().SequenceEqual(y.Cast<object>())) return false;
                }
                else if (!Equals(kv.Value, v)) return false;
            }
            return true;
        }

        public void Touch()
        {
            var ev = new List<Action>();
            lock (this) Reload(ev);
            Raise(ev);
        }

        /// <summary>Runs a change under the store's lock, after taking in other processes' changes, then raises its notifications.</summary>
        public T Change<T>(Func<List<Action>, T> change)
        {
            var ev = new List<Action>();
            T r;
            lock (this)
            {
                Reload(ev);
                r = change(ev);
                Write();
            }
            Raise(ev);
            return r;
        }

        public static void Raise(List<Action> ev) { foreach (var a in ev) a(); }

        public void Notify(List<Action> ev, string kind, string id, string a = null, string b = null)
        {
            switch (kind)
            {
                case "MessageCreated": ev.Add(() => OnMessageCreated?.Invoke(id)); break;
                case "MessageModified": ev.Add(() => OnMessageModified?.Invoke(id)); break;
                case "MessageDeleted": ev.Add(() => OnMessageDeletedEx?.Invoke(id, a)); break;
                case "MessageMoved": ev.Add(() => OnMessageMovedEx?.Invoke(id, a, b)); break;
                case "FolderCreated": ev.Add(() => OnFolderCreated?.Invoke(id)); break;
                case "FolderModified": ev.Add(() => OnFolderModified?.Invoke(id)); break;
                case "FolderDeleted": ev.Add(() => OnFolderDeleted?.Invoke(id)); break;
                case "FolderMoved": ev.Add(() => OnFolderMovedEx?.Invoke(id, a, b)); break;
            }
        }

        /// <summary>Watches the file for other processes' changes once a notification handler is joined.</summary>
        public void Watch()
        {
            lock (this)
                if (poller == null)
                    poller = new Timer(_ =>
                    {
                        try { Touch(); }
                        catch (Exception e) { Console.Error.WriteLine("Redemption stand-in: " + e.Message); }
                    }, null, 500, 500);
        }

        // ---- file format ----

        void TakeStamp(string file)
        {
            var fi = new FileInfo(file);
            stampTime = fi.LastWriteTimeUtc.Ticks; stampLength = fi.Length;
        }

        public void Write()
        {
            string tmp = Path + "." + System.Diagnostics.Process.GetCurrentProcess().Id + ".tmp";
            using (var w = new BinaryWriter(File.Create(tmp)))
            {
                w.Write(Magic); w.Write(Contents.Guid); w.Write(Contents.Name); w.Write(Contents.RootId); w.Write(Contents.IpmRootId);
                w.Write(Contents.Defaults.Count);
                foreach (var kv in Contents.Defaults) { w.Write(kv.Key); w.Write(kv.Value); }
                w.Write(Contents.Names.Count);
                foreach (var n in Contents.Names) w.Write(n);
                w.Write(Contents.Folders.Count);
                foreach (var f in Contents.Folders.Values)
                {
                    w.Write(f.Id); WriteValue(w, f.ParentId); w.Write(f.Name); WriteValue(w, f.ContainerClass);
                }
                w.Write(Contents.Items.Count);
                foreach (var i in Contents.Items.Values)
                {
                    w.Write(i.Id); w.Write(i.FolderId); w.Write(i.Hidden); w.Write(i.Props.Count);
                    foreach (var p in i.Props) { w.Write(p.Key); WriteValue(w, p.Value); }
                }
            }
            TakeStamp(tmp);
            if (File.Exists(Path)) File.Replace(tmp, Path, null); else File.Move(tmp, Path);
        }

        static StoreContents Read(string path)
        {
            using (var r = new BinaryReader(new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete)))
            {
                if (r.ReadString() != Magic) throw new IOException("Not a message store file: " + path);
                var s = new StoreContents { Guid = r.ReadString(), Name = r.ReadString(), RootId = r.ReadString(), IpmRootId = r.ReadString() };
                for (int n = r.ReadInt32(); n > 0; n--) s.Defaults[r.ReadInt32()] = r.ReadString();
                for (int n = r.ReadInt32(); n > 0; n--) s.Names.Add(r.ReadString());
                for (int n = r.ReadInt32(); n > 0; n--)
                {
                    var f = new FolderRec { Id = r.ReadString(), ParentId = (string)ReadValue(r), Name = r.ReadString(), ContainerClass = (string)ReadValue(r) };
                    s.Folders[f.Id] = f;
                }
                for (int n = r.ReadInt32(); n > 0; n--)
                {
                    var i = new ItemRec { Id = r.ReadString(), FolderId = r.ReadString(), Hidden = r.ReadBoolean() };
                    for (int m = r.ReadInt32(); m > 0; m--) i.Props[r.ReadInt32()] = ReadValue(r);
                    s.Items[i.Id] = i;
                }
                return s;
            }
        }

        static void WriteValue(BinaryWriter w, object v)
        {
            switch (v)
            {
                case null: w.Write((byte)0); break;
                case int i: w.Write((byte)1); w.Write(i); break;
                case bool b: w.Write((byte)2); w.Write(b); break;
                case string s: w.Write((byte)3); w.Write(s); break;
                case DateTime d: w.Write((byte)4); w.Write(d.ToBinary()); break;
                case byte[] a: w.Write((byte)5); w.Write(a.Length); w.Write(a); break;
                case string[] a: w.Write((byte)6); w.Write(a.Length); foreach (var s in a) w.Write(s ?? ""); break;
                case double d: w.Write((byte)7); w.Write(d); break;
                case long l: w.Write((byte)8); w.Write(l); break;
                // A value of any other .NET type, such as float, short or Guid, throws here when
                // the store is written. A property that MAPI would hold as PT_FLOAT, PT_SHORT or
                // PT_CLSID can be stored in this stub only if its value arrives as one of the
                // types above.
                default: throw new ArgumentException("Unsupported property value type " + v.GetType());
            }
        }

        static object ReadValue(BinaryReader r)
        {
            switch (r.ReadByte())
            {
                case 0: return null;
                case 1: return r.ReadInt32();
                case 2: return r.ReadBoolean();
                case 3: return r.ReadString();
                case 4: return DateTime.FromBinary(r.ReadInt64());
                case 5: return r.ReadBytes(r.ReadInt32());
                case 6: { var a = new string[r.ReadInt32()]; for (int i = 0; i < a.Length; i++) a[i] = r.ReadString(); return a; }
                case 7: return r.ReadDouble();
                case 8: return r.ReadInt64();
                default: throw new IOException("Damaged message store file");
            }
        }

        // ---- property values ----

        /// <summary>Converts a value to the property type in the low word of the tag.</summary>
        public static object ToType(int tag, object v)
        {
            if (v == null) return null;
            switch (tag & 0xFFFF)
            {
                case 0x0003: return Convert.ToInt32(v);
                case 0x000B: return Convert.ToBoolean(v);
                case 0x0014: return Convert.ToInt64(v);
                case 0x0005: return Convert.ToDouble(v);
                case 0x0040: return Convert.ToDateTime(v);
                case 0x001E: case 0x001F: return Convert.ToString(v);
                case 0x0102: return v is byte[] ? v : ((Array)v).Cast<object>().Select(Convert.ToByte).ToArray();
                case 0x101E: case 0x101F: return v is string[] ? v : ((Array)v).Cast<object>().Select(Convert.ToString).ToArray();
                default: return v;
            }
        }

        /// <summary>A property of a message as MAPI hands it out; Nothing when missing; binary as an Object array.</summary>
        public object ItemProp(string entryId, Dictionary<int, object> props, int tag)
        {
            int id = (int)((uint)tag >> 16);
            object v;
            if (id == PR_ENTRYID) v = Hex(entryId);
            else if (id == PR_OBJECT_TYPE) v = 5;
            else if (!props.TryGetValue(id, out v) && id == PR_NORMALIZED_SUBJECT && props.TryGetValue(PR_SUBJECT, out v))
            {
                string s = (string)v;
                int c = s.IndexOf(": ");
                if (c >= 1 && c <= 3 && s.Substring(0, c).All(char.IsLetter)) v = s.Substring(c + 2);
            }
            if (v is byte[] b) return b.Cast<object>().ToArray();
            return v;
        }

        public static byte[] Hex(string hex)
        {
            var b = new byte[hex.Length / 2];
            for (int i = 0; i < b.Length; i++) b[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
            return b;
        }
    }
}
