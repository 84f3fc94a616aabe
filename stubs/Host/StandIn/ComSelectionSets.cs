// Host stand-in: the named selection sets of a COM automation document (AcadSelectionSets, AcadSelectionSet).
// Select with acSelectionSetAll takes every entity of the drawing's spaces that passes the DXF group filter
// (0 type, 8 layer, 2 block name, 62 colour, 1001 extended data application).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

namespace StandIn
{
    public partial class ComDocument
    {
        private ComSelectionSets sets;
        public ComSelectionSets SelectionSets => sets ?? (sets = new ComSelectionSets(this));
    }

    public partial class ComSelectionSets : AcadSelectionSets
    {
        private readonly ComDocument doc;
        internal readonly List<ComSelectionSet> Sets = new List<ComSelectionSet>();
        internal ComSelectionSets(ComDocument d) { doc = d; }
        public AcadSelectionSet Add(string name)
        {
            if (Sets.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))) throw new System.Runtime.InteropServices.COMException("Duplicate record name");
            var set = new ComSelectionSet(this, name, doc.Document.Database); Sets.Add(set); return set;
        }
        public int Count => Sets.Count;
        public AcadSelectionSet this[object index] => index is string n
            ? Sets.FirstOrDefault(s => string.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase)) ?? throw new System.Runtime.InteropServices.COMException("Key not found")
            : (AcadSelectionSet)Sets[Convert.ToInt32(index)];
        public IEnumerator GetEnumerator() => Sets.ToList().GetEnumerator();
    }

    public partial class ComSelectionSet : AcadSelectionSet
    {
        private readonly ComSelectionSets owner;
        private readonly Database db;
        private readonly List<ObjectId> ids = new List<ObjectId>();
        internal ComSelectionSet(ComSelectionSets o, string name, Database d) { owner = o; Name = name; db = d; }
        public string Name { get; }
        private List<AcadEntity> Live => ids.Where(i => !i.IsErased).Select(i => (AcadEntity)i.GetObject(OpenMode.ForRead)).ToList();
        public int Count => Live.Count;
        public AcadEntity this[int i] => Live[i];
        public IEnumerator GetEnumerator() => Live.GetEnumerator();
        public void Delete() => owner.Sets.Remove(this);
        public void AddItems(AcadEntity[] ents) { foreach (var e in ents) { var id = ((DBObject)e).ObjectId; if (!ids.Contains(id)) ids.Add(id); } }

        /// <summary>
        /// Mode, point1 and point2 are ignored, so every mode acts as acSelectionSetAll and takes
        /// each entity owned by model or paper space that passes the filter. AutoCAD's Select uses
        /// them, for example keeping only what lies in the window from point1 to point2 for
        /// acSelectionSetWindow.
        /// </summary>
        public void Select(AcSelect mode, object point1 = null, object point2 = null, object filterType = null, object filterData = null)
        {
            var filter = Filter(filterType, filterData);
            foreach (var e in db.AllObjects.OfType<Entity>().Where(e => !e.IsErased && (e.OwnerId == db.ModelSpaceId || e.OwnerId == db.PaperSpaceId)))
                if ((filter == null || filter.Matches(e)) && !ids.Contains(e.ObjectId)) ids.Add(e.ObjectId);
        }
        /// <summary>Entities picked on the command line (handles), kept when they pass the filter.</summary>
        public void SelectOnScreen(object filterType = null, object filterData = null)
        {
            var filter = Filter(filterType, filterData);
            var res = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(new Autodesk.AutoCAD.EditorInput.PromptSelectionOptions(), filter);
            if (res.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK) foreach (var id in res.Value.GetObjectIds()) if (!ids.Contains(id)) ids.Add(id);
        }
        private static Autodesk.AutoCAD.EditorInput.SelectionFilter Filter(object types, object values)
        {
            if (types == null || values == null) return null;
            var t = ((Array)types).Cast<object>().Select(Convert.ToInt32).ToArray();
            var v = ((Array)values).Cast<object>().ToArray();
            return new Autodesk.AutoCAD.EditorInput.SelectionFilter(t.Select((c, i) => new TypedValue(c, v[i])).ToArray());
        }
    }
}
