// Host stand-in: Autodesk.Civil.ApplicationServices.StylesRoot, part of the civil add-on: the styles of a drawing by
// kind. Label styles are LabelStyle objects; their Category ("GeneralCurve", "GeneralLine", "AlignmentStationOffset",
// ...) puts them in a collection.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.ApplicationServices
{
    public partial class StylesRoot
    {
        private readonly Database db;
        internal StylesRoot(Database database) { db = database; }
        public LabelStylesRoot LabelStyles => new LabelStylesRoot(db);
    }

    public partial class LabelStylesRoot
    {
        private readonly Database db;
        internal LabelStylesRoot(Database database) { db = database; }
        public LabelStyleCollection GeneralCurveLabelStyles => new LabelStyleCollection(db, "GeneralCurve");
        public LabelStyleCollection GeneralLineLabelStyles => new LabelStyleCollection(db, "GeneralLine");
        public AlignmentLabelStylesRoot AlignmentLabelStyles => new AlignmentLabelStylesRoot(db);
    }

    public partial class AlignmentLabelStylesRoot
    {
        private readonly Database db;
        internal AlignmentLabelStylesRoot(Database database) { db = database; }
        public LabelStyleCollection StationOffsetLabelStyles => new LabelStyleCollection(db, "AlignmentStationOffset");
    }

    /// <summary>The label styles of one category: their ids, by position or name.</summary>
    public partial class LabelStyleCollection : IEnumerable<ObjectId>
    {
        private readonly List<LabelStyle> styles;
        internal LabelStyleCollection(Database db, string category) { styles = db.Live<LabelStyle>().Where(s => string.Equals(s.Category, category, StringComparison.OrdinalIgnoreCase)).ToList(); }
        public int Count => styles.Count;
        public bool Contains(string name) => styles.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(ObjectId id) => styles.Any(s => s.ObjectId == id);
        public ObjectId this[string name] => styles.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))?.ObjectId ?? throw new ArgumentException("there is no label style " + name);
        public ObjectId this[int index] => styles[index].ObjectId;
        public IEnumerator<ObjectId> GetEnumerator() => styles.Select(s => s.ObjectId).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
