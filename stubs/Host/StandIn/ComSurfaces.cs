// Host stand-in: the COM automation collections of the civil add-on's surfaces and surface styles (AeccSurfaces,
// AeccSurfaceStyles): lists of the drawing's surface objects, which are their own COM objects.
using System;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace StandIn
{
    /// <summary>The surfaces of a drawing, by position or name; new TIN and TIN volume surfaces go to model space.</summary>
    public sealed class ComSurfaces : ComList<AeccSurface>, AeccSurfaces
    {
        private readonly Database db;
        public ComSurfaces(Database database) : base(database.Live<Surface>().Cast<AeccSurface>(), s => s.Name) { db = database; }
        double AeccSurfaces.Count => Count;
        public object this[object i] => Find(i);
        public AeccTinSurface AddTinSurface(AeccTinCreationData data) => (AeccTinSurface)Add(new TinSurface(), data.Name, data.Description, data.Layer, data.Style);
        public AeccTinVolumeSurface AddTinVolumeSurface(AeccTinVolumeCreationData data)
        {
            if (!(data.BaseSurface is Surface b) || !(data.ComparisonSurface is Surface c)) throw new ArgumentException("a volume surface needs a base and a comparison surface");
            return (AeccTinVolumeSurface)Add(new TinVolumeSurface { BaseSurfaceId = b.ObjectId, ComparisonSurfaceId = c.ObjectId }, data.Name, data.Description, data.Layer, data.Style);
        }
        /// <summary>Adds a surface; a name must be new (no name gives "Surface n"), and the style must exist.</summary>
        private Surface Add(Surface s, string name, string description, string layer, string style)
        {
            if (string.IsNullOrEmpty(name)) name = Enumerable.Range(1, items.Count + 1).Select(n => "Surface " + n).First(n => items.All(x => !string.Equals(x.Name, n, StringComparison.OrdinalIgnoreCase)));
            if (items.Any(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("there is a surface named " + name + " already");
            var st = StyleBase.Named<SurfaceStyle>(db, style) ?? throw new ArgumentException("there is no surface style " + style);
            s.Name = name; s.Description = description ?? ""; s.StyleId = st.ObjectId;
            if (!string.IsNullOrEmpty(layer)) s.Layer = layer;
            db.AddObject(s, db.ModelSpaceId);
            items.Add(s);
            return s;
        }
        public void Remove(string name) { var s = (Surface)Find(name); s.Erase(); items.Remove(s); }
    }

    public sealed class ComSurfaceStyles : ComList<AeccSurfaceStyle>, AeccSurfaceStyles
    {
        public ComSurfaceStyles(Database database) : base(database.Live<SurfaceStyle>().Cast<AeccSurfaceStyle>(), s => s.Name) { }
        double AeccSurfaceStyles.Count => Count;
        public AeccSurfaceStyle this[object i] => Find(i);
    }
}
