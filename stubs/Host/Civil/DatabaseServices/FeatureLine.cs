// Host stand-in: Autodesk.Civil.DatabaseServices.FeatureLine, part of the civil add-on: a 3D line of points, each
// a PI (a vertex of the plan path) or an elevation point (on the path between PIs, it only sets an elevation).
// Distances along it are measured in plan. Its COM face is AeccLandFeatureLine; a site's COM collection of
// feature lines adds them from polylines.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbFeatureLine", "AECC_FEATURE_LINE")]
    public partial class FeatureLine : Autodesk.AutoCAD.DatabaseServices.Curve, AeccLandFeatureLine, ISiteMember
    {
        public string Name { get; set; } = "";
        public ObjectId SiteId { get; set; }
        public string StyleName { get; set; } = "";
        [Persisted] internal List<Point3d> Vertices { get; set; } = new List<Point3d>();
        /// <summary>Per point: true for a PI, false for an elevation point.</summary>
        [Persisted] internal List<bool> IsPI { get; set; } = new List<bool>();

        /// <summary>A feature line (without a site) of the vertices of a polyline or 3D polyline.</summary>
        public static ObjectId Create(string name, ObjectId curveId)
        {
            var db = curveId.Database;
            var fl = new FeatureLine { Name = name, Layer = ((Autodesk.AutoCAD.DatabaseServices.Entity)curveId.GetObject(OpenMode.ForRead)).Layer };
            fl.Vertices = VerticesOf(curveId.GetObject(OpenMode.ForRead));
            fl.IsPI = fl.Vertices.Select(v => true).ToList();
            return db.AddObject(fl, db.ModelSpaceId);
        }
        internal static List<Point3d> VerticesOf(DBObject curve)
        {
            switch (curve)
            {
                // Only the vertices are taken, so an arc segment of a polyline becomes a straight
                // chord here, whereas the host's feature lines keep arc segments.
                case Polyline p: return Enumerable.Range(0, p.NumberOfVertices).Select(p.GetPoint3dAt).ToList();
                case Polyline3d p3: return p3.Cast<ObjectId>().Select(i => ((PolylineVertex3d)i.GetObject(OpenMode.ForRead)).Position).ToList();
                case Line l: return new List<Point3d> { l.StartPoint, l.EndPoint };
                default: throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "a feature line is made from a line or polyline");
            }
        }

        public Point3d StartPoint => Vertices.First();
        public Point3d EndPoint => Vertices.Last();
        private static double Plan(Point3d a, Point3d b) => Math.Sqrt((b.X - a.X) * (b.X - a.X) + (b.Y - a.Y) * (b.Y - a.Y));
        public double Length2D { get { double d = 0; for (int i = 1; i < Vertices.Count; i++) d += Plan(Vertices[i - 1], Vertices[i]); return d; } }
        public double Length3D { get { double d = 0; for (int i = 1; i < Vertices.Count; i++) d += Vertices[i - 1].DistanceTo(Vertices[i]); return d; } }
        /// <summary>The point at a plan distance from the start, its elevation interpolated.</summary>
        public Point3d GetPointAtDist(double distance)
        {
            double d = 0;
            for (int i = 1; i < Vertices.Count; i++)
            {
                var l = Plan(Vertices[i - 1], Vertices[i]);
                if (d + l >= distance - 1e-9) { var f = l == 0 ? 0 : (distance - d) / l; return Vertices[i - 1] + (Vertices[i] - Vertices[i - 1]) * Math.Max(0, Math.Min(1, f)); }
                d += l;
            }
            throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "the distance is past the end of the feature line");
        }
        public void SetPointElevation(int index, double elevation) { var p = Vertices[index]; Vertices[index] = new Point3d(p.X, p.Y, elevation); }
        /// <summary>Inserts an elevation point where the plan point falls on the line (not at an existing point).</summary>
        public void InsertElevationPoint(Point3d point) => Insert(point, false);

        /// <summary>The plan distance of the closest position on the line to a point, and the segment it is on.</summary>
        private (double dist, int seg, Point3d onLine) Project(double x, double y)
        {
            double best = double.MaxValue, at = 0, d = 0; int seg = 0; Point3d on = Vertices.FirstOrDefault();
            for (int i = 1; i < Vertices.Count; i++)
            {
                Point3d a = Vertices[i - 1], b = Vertices[i]; var l = Plan(a, b);
                double t = l == 0 ? 0 : Math.Max(0, Math.Min(1, ((x - a.X) * (b.X - a.X) + (y - a.Y) * (b.Y - a.Y)) / (l * l)));
                var p = a + (b - a) * t; var off = Math.Sqrt((p.X - x) * (p.X - x) + (p.Y - y) * (p.Y - y));
                if (off < best - 1e-9) { best = off; at = d + t * l; seg = i - 1; on = p; }
                d += l;
            }
            return (at, seg, on);
        }
        private int IndexOf(double x, double y) => Vertices.FindIndex(v => Math.Abs(v.X - x) < 1e-6 && Math.Abs(v.Y - y) < 1e-6);
        private void Insert(Point3d point, bool pi)
        {
            if (IndexOf(point.X, point.Y) >= 0) throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.DuplicateKey, "the feature line has a point there");
            var (_, seg, on) = Project(point.X, point.Y);
            Vertices.Insert(seg + 1, pi ? point : new Point3d(on.X, on.Y, point.Z));
            IsPI.Insert(seg + 1, pi);
        }
        private static double[] Xyz(object p) { var a = ((Array)p).Cast<object>().Select(Convert.ToDouble).ToArray(); return new[] { a[0], a[1], a.Length > 2 ? a[2] : 0 }; }
        protected override IEnumerable<Point3d> Points() => Vertices;
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < Vertices.Count; i++) Vertices[i] = m.Transform(Vertices[i]); }

        // ---- COM (AeccLandFeatureLine)
        string IAeccLandFeatureLine.DisplayName => Name;
        string IAeccLandFeatureLine.Handle => Handle.ToString();
        long IAeccLandFeatureLine.ObjectID => ObjectId.OldId;
        int IAeccLandFeatureLine.PIPointsCount => IsPI.Count(x => x);
        /// <summary>
        /// Reading TrueColor throws in this stub and setting it is ignored, unlike the host's
        /// automation object, which returns and changes the entity's colour.
        /// </summary>
        Autodesk.AutoCAD.Interop.Common.AcadAcCmColor IAeccLandFeatureLine.TrueColor { get => throw new NotImplementedException("the stand-in does not serve TrueColor"); set { } }
        Autodesk.AutoCAD.Interop.Common.ACAD_LWEIGHT IAeccLandFeatureLine.Lineweight { get => (Autodesk.AutoCAD.Interop.Common.ACAD_LWEIGHT)(int)LineWeight; set => LineWeight = (LineWeight)(int)value; }
        string IAeccLandFeatureLine.Material { get; set; } = "ByLayer";
        string AeccLandFeatureLine.Style { get => StyleName; set => StyleName = value; }
        void IAeccLandFeatureLine.Delete() => Erase();
        void IAeccLandFeatureLine.Update() { }
        /// <summary>The points of the kinds asked for, as x, y, z, x, y, z ...</summary>
        object IAeccLandFeatureLine.GetPoints(AeccLandFeatureLinePointType type) =>
            Vertices.Where((v, i) => (IsPI[i] ? type.HasFlag(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI) : type.HasFlag(AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)))
                .SelectMany(v => new[] { v.X, v.Y, v.Z }).ToArray();
        void IAeccLandFeatureLine.SetPointElevation(object point)
        {
            var p = Xyz(point); int i = IndexOf(p[0], p[1]);
            if (i < 0) throw new ArgumentException("no point of the feature line at " + p[0] + "," + p[1]);
            SetPointElevation(i, p[2]);
        }
        void IAeccLandFeatureLine.SetPointsElevation(object points)
        {
            var a = ((Array)points).Cast<object>().Select(Convert.ToDouble).ToArray();
            for (int k = 0; k + 2 < a.Length; k += 3) ((IAeccLandFeatureLine)this).SetPointElevation(new[] { a[k], a[k + 1], a[k + 2] });
        }
        /// <summary>Each point takes the elevation of the closest position on the other feature line.</summary>
        void IAeccLandFeatureLine.SetElevationsFromOffsetSource(Autodesk.AutoCAD.Interop.Common.AcadEntity source)
        {
            var src = (FeatureLine)source;
            for (int i = 0; i < Vertices.Count; i++) { var (d, _, _) = src.Project(Vertices[i].X, Vertices[i].Y); SetPointElevation(i, src.GetPointAtDist(d).Z); }
        }
        void IAeccLandFeatureLine.InsertFeaturePoint(object point, AeccLandFeatureLinePointType type) { var p = Xyz(point); Insert(new Point3d(p[0], p[1], p[2]), type == AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI); }
        void IAeccLandFeatureLine.DeleteFeaturePoint(object point)
        {
            var p = Xyz(point); int i = IndexOf(p[0], p[1]);
            if (i < 0) throw new ArgumentException("no point of the feature line at " + p[0] + "," + p[1]);
            Vertices.RemoveAt(i); IsPI.RemoveAt(i);
        }
        double IAeccLandFeatureLine.Get2dDistanceAtPoint(object point) { var p = Xyz(point); return Project(p[0], p[1]).dist; }
        double IAeccLandFeatureLine.Get2dDistanceBetweenPoints(object from, object to)
        {
            var a = Xyz(from); var b = Xyz(to);
            return Math.Abs(Project(b[0], b[1]).dist - Project(a[0], a[1]).dist);
        }
        /// <summary>Feature lines here have straight segments only.</summary>
        double IAeccLandFeatureLine.GetBulgeAtPoint(object point) => 0;
        /// <summary>
        /// This stub serves straight segments only: GetBulgeAtPoint above always gives 0, and this
        /// setter throws on any nonzero bulge and does nothing for zero. The host's feature lines
        /// can have arcs, so there a point's bulge is read and set.
        /// </summary>
        void IAeccLandFeatureLine.SetBulgeAtPoint(object point, double bulge)
        {
            if (Math.Abs(bulge) > 1e-12) throw new NotImplementedException("the stand-in's feature lines have straight segments only");
        }
        /// <summary>The change of plan direction at a point, in radians (0 at the ends).</summary>
        double IAeccLandFeatureLine.GetDeflectionAngleAtPoint(object point)
        {
            var p = Xyz(point); int i = IndexOf(p[0], p[1]);
            if (i <= 0 || i >= Vertices.Count - 1) return 0;
            var a1 = Math.Atan2(Vertices[i].Y - Vertices[i - 1].Y, Vertices[i].X - Vertices[i - 1].X);
            var a2 = Math.Atan2(Vertices[i + 1].Y - Vertices[i].Y, Vertices[i + 1].X - Vertices[i].X);
            var d = a2 - a1; while (d > Math.PI) d -= 2 * Math.PI; while (d < -Math.PI) d += 2 * Math.PI;
            return d;
        }
    }
}

namespace StandIn
{
    public partial class ComFeatureLines : ComList<AeccLandFeatureLine>, AeccLandFeatureLines
    {
        private readonly Autodesk.Civil.DatabaseServices.Site site;
        public ComFeatureLines(Autodesk.Civil.DatabaseServices.Site site) : base(site.Members<Autodesk.Civil.DatabaseServices.FeatureLine>(), f => ((Autodesk.Civil.DatabaseServices.FeatureLine)f).Name) { this.site = site; }
        /// <summary>A feature line of the site with the polyline's vertices (the polyline stays).</summary>
        public AeccLandFeatureLine AddFromPolyline(object polylineOldId, object styleOrName)
        {
            var style = styleOrName == null ? null : styleOrName as AeccFeatureLineStyle ?? site.Database.Live<Autodesk.Civil.DatabaseServices.Styles.FeatureLineStyle>()
                .FirstOrDefault(s => string.Equals(s.Name, Convert.ToString(styleOrName), StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("there is no feature line style " + styleOrName);
            var id = site.Database.TryGetObjectId(polylineOldId is IntPtr p ? p.ToInt64() : Convert.ToInt64(polylineOldId));
            if (id.IsNull || id.IsErased) throw new System.Runtime.InteropServices.COMException("no polyline with that id");
            var src = (Autodesk.AutoCAD.DatabaseServices.Entity)id.GetObject(OpenMode.ForRead);
            var fl = new Autodesk.Civil.DatabaseServices.FeatureLine { SiteId = site.ObjectId, StyleName = style?.Name ?? "", Layer = src.Layer };
            fl.Vertices = Autodesk.Civil.DatabaseServices.FeatureLine.VerticesOf(src);
            fl.IsPI = fl.Vertices.Select(v => true).ToList();
            fl.Name = "Feature Line - (" + (Count + 1) + ")";
            site.Database.AddObject(fl, site.Database.ModelSpaceId);
            return fl;
        }
        AeccLandFeatureLine AeccLandFeatureLines.this[object index] => Find(index);
    }
}
