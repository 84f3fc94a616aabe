// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.StyleCollectionBase, part of the civil add-on: the ids of
// the drawing's styles of one kind, by position or name.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class StyleCollectionBase : IEnumerable<ObjectId>
    {
        private readonly Func<List<StyleBase>> styles;
        internal StyleCollectionBase(Func<List<StyleBase>> list) { styles = list; }
        protected StyleCollectionBase() : this(() => new List<StyleBase>()) { }
        private List<StyleBase> List => styles();
        public int Count => List.Count;
        public ObjectId this[int index] => index >= 0 && index < List.Count ? List[index].ObjectId : throw new ArgumentException("there is no style " + index);
        public ObjectId this[string name] => (List.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("there is no style named " + name)).ObjectId;
        public bool Contains(string name) => List.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(ObjectId id) => List.Any(s => s.ObjectId == id);
        public IEnumerator<ObjectId> GetEnumerator() => List.Select(s => s.ObjectId).ToList().GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>The styles of a drawing, by kind (CivilDocument.Styles).</summary>
    public sealed partial class StylesRoot
    {
        private readonly Database db;
        internal StylesRoot(Database database) { db = database; }
        private StyleCollectionBase Of<T>(Func<T, bool> test = null) where T : StyleBase => new StyleCollectionBase(() => db.Live<T>().Where(s => test == null || test(s)).Cast<StyleBase>().ToList());
        public StyleCollectionBase SurfaceStyles => Of<SurfaceStyle>();
        public StyleCollectionBase PointStyles => Of<PointStyle>();
        public StyleCollectionBase AlignmentStyles => Of<AlignmentStyle>();
        public StyleCollectionBase ProfileStyles => Of<ProfileStyle>();
        public StyleCollectionBase ProfileViewStyles => Of<ProfileViewStyle>();
        public StyleCollectionBase ParcelStyles => Of<ParcelStyle>();
        public StyleCollectionBase FeatureLineStyles => Of<FeatureLineStyle>();
        public LabelStylesRoot LabelStyles => new LabelStylesRoot(this);

        /// <summary>The label styles of a drawing, by the kind of label.</summary>
        public sealed partial class LabelStylesRoot
        {
            private readonly StylesRoot r;
            internal LabelStylesRoot(StylesRoot root) { r = root; }
            public SurfaceLabelStylesRoot SurfaceLabelStyles => new SurfaceLabelStylesRoot(r);
        }

        /// <summary>The surface label styles: spot elevation, slope and contour labels.</summary>
        public sealed class SurfaceLabelStylesRoot
        {
            private readonly StylesRoot r;
            internal SurfaceLabelStylesRoot(StylesRoot root) { r = root; }
            public StyleCollectionBase SpotElevationLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.SurfaceSpotElevation);
            public StyleCollectionBase SlopeLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.SurfaceSlope);
            public StyleCollectionBase ContourLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.SurfaceContour);
        }
    }
}
