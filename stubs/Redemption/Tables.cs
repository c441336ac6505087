// Stand-in for the Redemption COM library: MAPI tables over the items or subfolders of a folder,
// with columns, a stable multi-key sort and the restrictions (AND, NOT, property, content) the
// project builds.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Redemption
{
    public enum RestrictionKind { RES_AND = 0, RES_NOT = 2, RES_CONTENT = 3, RES_PROPERTY = 4 }
    public enum PropsRelop { RELOP_GE = 3, RELOP_NE = 5 }
    public enum ContentFuzzyLevel { FL_IGNORECASE = 0x10000 }

    public interface IRestrictionAnd { object Add(RestrictionKind kind); }
    public interface IRestrictionNot { object SetKind(RestrictionKind kind); }
    public interface IRestrictionProperty { PropsRelop relop { get; set; } int ulPropTag { get; set; } object lpProp { get; set; } }
    public interface IRestrictionContent { ContentFuzzyLevel ulFuzzyLevel { get; set; } int ulPropTag { get; set; } object lpProp { get; set; } }

    internal abstract class Restriction
    {
        /// <summary>As MAPI: a property or content restriction on a missing property is false.</summary>
        public abstract bool Match(Func<int, object> get);

        public static Restriction Make(RestrictionKind kind)
        {
            switch (kind)
            {
                case RestrictionKind.RES_AND: return new RestrictionAnd();
                case RestrictionKind.RES_NOT: return new RestrictionNot();
                case RestrictionKind.RES_PROPERTY: return new RestrictionProperty();
                case RestrictionKind.RES_CONTENT: return new RestrictionContent();
                // Only AND, NOT, property and content restrictions exist in this stub; any other
                // kind, such as RES_OR, throws NotSupportedException, while MAPI defines and
                // evaluates those kinds.
                default: throw new NotSupportedException(kind.ToString());
            }
        }
    }

    internal class RestrictionAnd : Restriction, IRestrictionAnd
    {
        readonly List<Restriction> parts = new List<Restriction>();
        public object Add(RestrictionKind kind) { var r = Make(kind); parts.Add(r); return r; }
        public override bool Match(Func<int, object> get) { return parts.All(p => p.Match(get)); }
    }

    internal class RestrictionNot : Restriction, IRestrictionNot
    {
        Restriction inner;
        public object SetKind(RestrictionKind kind) { return inner = Make(kind); }
        public override bool Match(Func<int, object> get) { return !inner.Match(get); }
    }

    internal class RestrictionProperty : Restriction, IRestrictionProperty
    {
        public PropsRelop relop { get; set; }
        public int ulPropTag { get; set; }
        public object lpProp { get; set; }

        public override bool Match(Func<int, object> get)
        {
            object v = get(ulPropTag);
            if (v == null) return false;
            int c = MAPITable.Compare(v, StoreData.ToType(ulPropTag, lpProp));
            // Every relop other than RELOP_GE is tested as not-equal here, so a RELOP_EQ or
            // RELOP_LT value cast into PropsRelop still tests c != 0, unlike MAPI, which gives
            // each relational operator its own test.
            return relop == PropsRelop.RELOP_GE ? c >= 0 : c != 0;
        }
    }

    internal class RestrictionContent : Restriction, IRestrictionContent
    {
        public ContentFuzzyLevel ulFuzzyLevel { get; set; }
        public int ulPropTag { get; set; }
        public object lpProp { get; set; }

        public override bool Match(Func<int, object> get)
        {
            object v = get(ulPropTag);
            var values = v is string[] a ? a : v is string s ? new[] { s } : new string[0];
            var how = (ulFuzzyLevel & ContentFuzzyLevel.FL_IGNORECASE) != 0 ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal;
            // Only whole-value matches count here: the substring and prefix levels (FL_SUBSTRING,
            // FL_PREFIX) are ignored, so a substring search that MAPI would match finds nothing.
            // Only FL_IGNORECASE changes the test, switching it to ordinal case-insensitive
            // comparison.
            return values.Any(x => string.Equals(x, (string)lpProp, how));
        }
    }

    public class TableFilter
    {
        internal Restriction Root;
        internal bool Active;

        public void Clear() { Root = null; Active = false; }
        public object SetKind(RestrictionKind kind) { return Root = Restriction.Make(kind); }
        public void Restrict() { Active = Root != null; }
    }

    public class MAPITable
    {
        internal class Row
        {
            public readonly object Key;
            public readonly Func<int, object> Get;
            public Row(object key, Func<int, object> get) { Key = key; Get = get; }
        }

        readonly Func<IEnumerable<Row>> source;
        readonly StoreData data;
        int[] sortTags = new int[0];
        bool[] sortDesc = new bool[0];
        List<Row> rows;
        int pos;

        public MAPITable() : this(() => Enumerable.Empty<Row>(), null) { }
        internal MAPITable(Func<IEnumerable<Row>> source, StoreData data) { this.source = source; this.data = data; Filter = new TableFilter(); }

        public TableFilter Filter { get; }
        public int[] Columns { get; set; }

        /// <summary>Sorts by one tag or an array of tags; directions (True = descending) may be fewer than the tags.</summary>
        public void Sort(object columns, object descending = null)
        {
            sortTags = columns is Array a ? a.Cast<object>().Select(Convert.ToInt32).ToArray() : new[] { Convert.ToInt32(columns) };
            sortDesc = descending is Array d ? d.Cast<object>().Select(Convert.ToBoolean).ToArray()
                : descending == null || descending is System.Reflection.Missing ? new bool[0] : new[] { Convert.ToBoolean(descending) };
            rows = null;
        }

        public void GoToFirst() { rows = null; pos = 0; }

        /// <summary>The next row's values in column order (a missing property as -2147221233), or Nothing after the last row.</summary>
        public Array GetRow()
        {
            if (rows == null) rows = Ordered();
            if (pos >= rows.Count) return null;
            var r = rows[pos++];
            return (Columns ?? new[] { 0x0FFF0102 }).Select(c => r.Get(c) ?? StoreData.NotFound).ToArray();
        }

        internal List<Row> Ordered()
        {
            List<Row> list;
            if (data != null) data.Touch();
            lock (data ?? new object())
                list = source().Where(r => !Filter.Active || Filter.Root.Match(r.Get)).ToList();
            var keyed = list.Select((r, i) => new { r, i, k = sortTags.Select(t => r.Get(t)).ToArray() }).ToList();
            keyed.Sort((x, y) =>
            {
                for (int n = 0; n < sortTags.Length; n++)
                {
                    int c = Compare(x.k[n], y.k[n]);
                    if (c != 0) return n < sortDesc.Length && sortDesc[n] ? -c : c;
                }
                return x.i.CompareTo(y.i);
            });
            return keyed.Select(x => x.r).ToList();
        }

        /// <summary>Missing first; strings as String.CompareTo; binary byte by byte; times in UTC; numbers by value.</summary>
        internal static int Compare(object a, object b)
        {
            if (a == null || b == null) return (a == null ? 0 : 1) - (b == null ? 0 : 1);
            if (a is string s && b is string t) return s.CompareTo(t);
            if (a is DateTime d && b is DateTime e)
                return (d.Kind == DateTimeKind.Local ? d.ToUniversalTime() : d).CompareTo(e.Kind == DateTimeKind.Local ? e.ToUniversalTime() : e);
            if (a is Array x && b is Array y)
            {
                var u = x.Cast<object>().ToArray(); var w = y.Cast<object>().ToArray();
                for (int i = 0; i < Math.Min(u.Length, w.Length); i++)
                {
                    int c = Compare(u[i], w[i]);
                    if (c != 0) return c;
                }
                return u.Length.CompareTo(w.Length);
            }
            if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string) && !(a is DateTime) && !(b is DateTime))
                return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
            return string.CompareOrdinal(a.GetType().Name, b.GetType().Name);
        }
    }
}
