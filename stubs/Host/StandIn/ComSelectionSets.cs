// Host stand-in: the named selection sets of a COM document (AcadSelectionSets, AcadSelectionSet). A set is
// filled from the command line like any selection, through the editor, with the DXF filter it is given.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

namespace StandIn
{
    public sealed class ComSelectionSets : AcadSelectionSets
    {
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<ComDocument, ComSelectionSets> map = new System.Runtime.CompilerServices.ConditionalWeakTable<ComDocument, ComSelectionSets>();
        internal static ComSelectionSets Of(ComDocument d) => map.GetValue(d, x => new ComSelectionSets(x));
        private readonly ComDocument doc;
        internal readonly List<ComSelectionSet> Sets = new List<ComSelectionSet>();
        private ComSelectionSets(ComDocument d) { doc = d; }
        /// <summary>A set by name or position; a missing one is an error.</summary>
        public object Item(object index) => index is string s ? Sets.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("no selection set " + s) : Sets[Convert.ToInt32(index)];
        /// <summary>A new empty set; the name must be free.</summary>
        public AcadSelectionSet Add(string name)
        {
            if (Sets.Any(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("a selection set named " + name + " exists");
            var s = new ComSelectionSet(this, doc, name);
            Sets.Add(s);
            return s;
        }
        public IEnumerator GetEnumerator() => Sets.ToList().GetEnumerator();
    }

    public sealed class ComSelectionSet : AcadSelectionSet
    {
        private readonly ComSelectionSets owner; private readonly ComDocument doc;
        private readonly List<DBObject> items = new List<DBObject>();
        internal ComSelectionSet(ComSelectionSets o, ComDocument d, string name) { owner = o; doc = d; Name = name; }
        public string Name { get; }
        public double Count { get => items.Count; set => throw new NotSupportedException("Count is read-only"); }
        public object this[int i] => items[i];
        public void Delete() => owner.Sets.Remove(this);
        public void AddItems(AcadEntity[] ents) => items.AddRange(ents.OfType<DBObject>());
        /// <summary>Asks for a selection on the command line, keeping the objects the filter lets through.</summary>
        public void SelectOnScreen(short[] codes, object[] values)
        {
            var filter = codes == null ? null : new SelectionFilter(codes.Select((c, i) => new TypedValue(c, values[i])).ToArray());
            var r = doc.Document.Editor.GetSelection(filter);
            if (r.Status == PromptStatus.OK) items.AddRange(r.Value.GetObjectIds().Select(id => id.GetObject(OpenMode.ForRead)));
        }
        public void Select(object mode, object corner1, object corner2, short[] codes, object[] values) => throw new NotImplementedException("selection by mode");
        public void Select(AcSelect mode, short[] codes, object[] values) => throw new NotImplementedException("selection by mode");
        public IEnumerator GetEnumerator() => items.ToList().GetEnumerator();
    }
}
