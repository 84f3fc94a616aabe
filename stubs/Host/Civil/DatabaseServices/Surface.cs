// Host stand-in: Autodesk.Civil.DatabaseServices.Surface, part of the civil add-on: a terrain surface of the
// drawing. Its triangles come from a Tin built from the surface's data; the COM side (AeccSurface) is the
// same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbSurface", "AECC_SURFACE")]
    public abstract partial class Surface : Entity, ITerrainSurface, AeccSurface
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        /// <summary>True for a data-shortcut reference to a surface of another drawing.</summary>
        public bool IsReferenceObject { get; set; }
        /// <summary>Persisted: the elevation analysis regions (minimum, maximum, colour of each).</summary>
        [Persisted] internal List<double> RegionMinimums { get; set; } = new List<double>();
        [Persisted] internal List<double> RegionMaximums { get; set; } = new List<double>();
        [Persisted] internal List<int> RegionColors { get; set; } = new List<int>();

        private Tin cached; private string cachedKey;
        /// <summary>The points the triangles are built from, and the text that changes whenever they do.</summary>
        internal abstract (IEnumerable<Point3d> points, IList<List<Point2d>> outer, IList<List<Point2d>> clip, IList<List<Point2d>> hide) Data();
        internal abstract string DataKey();
        /// <summary>Whether a triangle with its centroid at a plan point belongs to the surface.</summary>
        internal virtual bool Keeps(double x, double y) => true;
        /// <summary>The triangulation of the surface's current data.</summary>
        internal Tin Model
        {
            get
            {
                var key = DataKey();
                if (cached == null || key != cachedKey) { var d = Data(); cached = Tin.Build(d.points, d.outer, d.clip, d.hide, Keeps); cachedKey = key; }
                return cached;
            }
        }

        /// <summary>The elevation of the surface at a point of the plan; fails outside the surface.</summary>
        public double FindElevationAtXY(double x, double y) =>
            Model.ElevationAt(x, y) ?? throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, $"the point ({x}, {y}) is not on the surface {Name}");

        /// <summary>Adds a polyline at the elevation for each contour line of the surface there, in model space.</summary>
        public ObjectIdCollection ExtractContoursAt(double elevation)
        {
            var ids = new ObjectIdCollection();
            foreach (var (pts, closed) in Model.ContoursAt(elevation))
            {
                var pl = new Polyline { Elevation = elevation, Closed = closed, Layer = Layer };
                for (int i = 0; i < pts.Count; i++) pl.AddVertexAt(i, pts[i], 0, 0, 0);
                ids.Add(Database.AddObject(pl, Database.ModelSpaceId));
            }
            return ids;
        }

        /// <summary>Adds a closed 3D polyline along each border of the surface, in model space.</summary>
        public ObjectIdCollection ExtractBorder(SurfaceExtractionSettingsType type)
        {
            var ids = new ObjectIdCollection();
            foreach (var ring in Model.Border())
                ids.Add(Database.AddObject(new Polyline3d(Poly3dType.SimplePoly, new Point3dCollection(ring.ToArray()), true) { Layer = Layer }, Database.ModelSpaceId));
            return ids;
        }

        /// <summary>Elevations along a curve: its sample points and where it crosses the triangle edges, in order.</summary>
        public Point3dCollection SampleElevations(ObjectId curveId)
        {
            var c = (Curve)curveId.GetObject(OpenMode.ForRead);
            var plan = new List<Point2d>();
            for (int i = 0; i <= 64; i++) { var p = c.GetPointAtParameter(c.StartParam + (c.EndParam - c.StartParam) * i / 64); plan.Add(new Point2d(p.X, p.Y)); }
            return new Point3dCollection(Sample(plan).ToArray());
        }

        internal List<Point3d> Sample(IList<Point2d> plan)
        {
            var tin = Model; var result = new List<Point3d>();
            for (int s = 0; s + 1 < plan.Count; s++)
            {
                Point2d a = plan[s], b = plan[s + 1];
                var fs = new List<double> { 0, 1 };
                foreach (var t in tin.T)
                    for (int e = 0; e < 3; e++)
                    {
                        Point3d p = tin.V[t[e]], q = tin.V[t[(e + 1) % 3]];
                        double dx = b.X - a.X, dy = b.Y - a.Y, ex = q.X - p.X, ey = q.Y - p.Y, den = dx * ey - dy * ex;
                        if (Math.Abs(den) < 1e-12) continue;
                        double f = ((p.X - a.X) * ey - (p.Y - a.Y) * ex) / den, g = ((p.X - a.X) * dy - (p.Y - a.Y) * dx) / den;
                        if (f > 0 && f < 1 && g >= 0 && g <= 1) fs.Add(f);
                    }
                foreach (var f in fs.Distinct().OrderBy(f => f))
                {
                    double x = a.X + (b.X - a.X) * f, y = a.Y + (b.Y - a.Y) * f;
                    var z = tin.ElevationAt(x, y);
                    if (z != null && (result.Count == 0 || result[result.Count - 1].DistanceTo(new Point3d(x, y, z.Value)) > 1e-9)) result.Add(new Point3d(x, y, z.Value));
                }
            }
            return result;
        }

        protected override IEnumerable<Point3d> Points() => Model.V;

        // ---- COM (AeccSurface) ----
        public void Delete() => Erase();
        double AeccSurface.FindElevationAtXY(double x, double y) => FindElevationAtXY(x, y);
        public void GetBoundingBox(ref object low, ref object high)
        {
            var v = Model.V;
            if (v.Count == 0) throw new InvalidOperationException("the surface " + Name + " has no points");
            low = new[] { v.Min(p => p.X), v.Min(p => p.Y), v.Min(p => p.Z) };
            high = new[] { v.Max(p => p.X), v.Max(p => p.Y), v.Max(p => p.Z) };
        }
        string AeccSurface.Handle => Handle.ToString();
        public object OutputTriangles => Model.T.SelectMany(t => t.SelectMany(i => new[] { Model.V[i].X, Model.V[i].Y, Model.V[i].Z })).ToArray();
        public virtual object Statistics => new SurfaceStatistics(this);
        /// <summary>The name of the surface's style; setting it takes the surface style of that name.</summary>
        public string Style
        {
            get => (StyleId.Target as StyleBase)?.Name ?? "";
            set => StyleId = (StyleBase.Named<SurfaceStyle>(Database, value) ?? throw new ArgumentException("there is no surface style " + value)).ObjectId;
        }
        /// <summary>The name of the surface's style.</summary>
        public string StyleName => Style;
        public object SurfaceAnalysis => new Analysis(this);
        public abstract AeccSurfaceType Type { get; }

        /// <summary>Elevation (and, for volume surfaces, cut and fill) figures of a surface.</summary>
        public class SurfaceStatistics
        {
            protected readonly Surface s;
            internal SurfaceStatistics(Surface surface) { s = surface; }
            private IList<Point3d> V => s.Model.V.Count > 0 ? s.Model.V : throw new InvalidOperationException("the surface " + s.Name + " has no points");
            public double MinElevation => V.Min(p => p.Z);
            public double MaxElevation => V.Max(p => p.Z);
            public double MeanElevation => V.Average(p => p.Z);
            public int NumberOfPoints => s.Model.V.Count;
            public int NumberOfTriangles => s.Model.T.Count;
            public double Area2D => s.Model.Area2d;
        }

        /// <summary>The surface's elevation analysis: regions of equal elevation range, kept on the surface.</summary>
        public sealed class Analysis
        {
            private readonly Surface s;
            internal Analysis(Surface surface) { s = surface; }
            public Analysis ElevationAnalysis => this;
            /// <summary>Splits the elevation range of the surface into equal regions (colours 10, 20, ...).</summary>
            public void CalculateElevationRegions(int count, bool keepColors)
            {
                if (count < 1) throw new ArgumentException("the number of regions must be positive");
                var st = new SurfaceStatistics(s); double lo = st.MinElevation, step = (st.MaxElevation - lo) / count;
                var colors = s.RegionColors.ToList();
                s.RegionMinimums = Enumerable.Range(0, count).Select(i => lo + i * step).ToList();
                s.RegionMaximums = Enumerable.Range(0, count).Select(i => lo + (i + 1) * step).ToList();
                s.RegionColors = Enumerable.Range(0, count).Select(i => keepColors && i < colors.Count ? colors[i] : 10 * (i + 1)).ToList();
            }
            public AeccElevationRegions ElevationRegions => new Regions(s);
        }

        private sealed class Regions : AeccElevationRegions
        {
            private readonly Surface s;
            internal Regions(Surface surface) { s = surface; }
            public AeccElevationRegion this[object index]
            {
                get
                {
                    int i = Convert.ToInt32(index);
                    if (i < 0 || i >= s.RegionMinimums.Count) throw new ArgumentException("there is no elevation region " + i);
                    return new Region(s, i);
                }
            }
            public int Count => s.RegionMinimums.Count;
            public System.Collections.IEnumerator GetEnumerator() => Enumerable.Range(0, Count).Select(i => (AeccElevationRegion)new Region(s, i)).GetEnumerator();
        }

        private sealed class Region : AeccElevationRegion
        {
            private readonly Surface s; private readonly int i;
            internal Region(Surface surface, int index) { s = surface; i = index; }
            public double MinimumElevation { get => s.RegionMinimums[i]; set { s.UpgradeOpen(); s.RegionMinimums[i] = value; } }
            public double MaximumElevation { get => s.RegionMaximums[i]; set { s.UpgradeOpen(); s.RegionMaximums[i] = value; } }
            public int Color { get => s.RegionColors[i]; set { s.UpgradeOpen(); s.RegionColors[i] = value; } }
        }

        /// <summary>Stand-in only: the points of an entity that a surface takes from it (vertices, ends, positions).</summary>
        internal static List<Point3d> PointsOf(DBObject o)
        {
            switch (o)
            {
                case Polyline p: return Enumerable.Range(0, p.NumberOfVertices).Select(p.GetPoint3dAt).ToList();
                case Polyline3d p: return p.Cast<ObjectId>().Select(id => ((PolylineVertex3d)id.Target).Position).ToList();
                case Line l: return new List<Point3d> { l.Start, l.End };
                case DBPoint d: return new List<Point3d> { d.Position };
                case Curve c: return Enumerable.Range(0, 33).Select(i => c.GetPointAtParameter(c.StartParam + (c.EndParam - c.StartParam) * i / 32)).ToList();
            }
            throw new ArgumentException("a " + o.GetType().Name + " cannot give points to a surface");
        }
        /// <summary>Stand-in only: the entities of a COM argument (one entity or an array of them).</summary>
        internal static IEnumerable<DBObject> EntitiesOf(object arg) => arg is Array a ? a.Cast<object>().Where(x => x != null).Cast<DBObject>() : new[] { (DBObject)arg };
        internal static string Key(IEnumerable<Point3d> pts) { double s = 0; int n = 0; foreach (var p in pts) { n++; s += p.X * 1.3 + p.Y * 1.7 + p.Z * 1.9 + n; } return n + ":" + s.ToString("R"); }
    }
}
