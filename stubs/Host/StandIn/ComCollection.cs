// Host stand-in: the collections of the COM automation side (sites, parcels, surfaces, point groups ...): live
// views over the drawing's objects that implement the item's COM interface, indexed by position or name.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace StandIn
{
    public partial class ComCollection<T> : IEnumerable where T : class
    {
        private readonly Func<IEnumerable<T>> items;
        public ComCollection(Func<IEnumerable<T>> items) { this.items = items; }
        internal List<T> Items => items().ToList();
        public int Count => Items.Count;
        /// <summary>The item at a position, or the item of a name (the name compared without case).</summary>
        public T Item(object index)
        {
            if (index is string name)
                return Items.FirstOrDefault(i => string.Equals(NameOf(i), name, StringComparison.OrdinalIgnoreCase))
                    ?? throw new ArgumentException("no item named " + name);
            int n = Convert.ToInt32(index);
            var l = Items;
            if (n < 0 || n >= l.Count) throw new ArgumentOutOfRangeException(nameof(index), "no item " + n + " of " + l.Count);
            return l[n];
        }
        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        /// <summary>The Name (property or method) of an item.</summary>
        internal static string NameOf(object o)
        {
            foreach (var t in new[] { o.GetType() }.Concat(o.GetType().GetInterfaces()))
            {
                var p = t.GetProperty("Name", BindingFlags.Instance | BindingFlags.Public);
                if (p != null && p.GetIndexParameters().Length == 0) return Convert.ToString(p.GetValue(o));
                var m = t.GetMethod("Name", Type.EmptyTypes);
                if (m != null) return Convert.ToString(m.Invoke(o, null));
            }
            return null;
        }
    }
}
