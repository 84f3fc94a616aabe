// Host stand-in: Autodesk.Civil.DatabaseServices.FeatureLine, part of the civil add-on: a 3D line of points
// (Vertices) in a site. The COM face (AeccLandFeatureLine) is the same object; the members not reached here fail.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbFeatureLine", "AECC_FEATURE_LINE")]
    public partial class FeatureLine : Entity, AeccLandFeatureLine
    {
        public string Name { get; set; } = "";
        public ObjectId SiteId { get; set; }
        public List<Point3d> Vertices { get; set; } = new List<Point3d>();

        public Point3d StartPoint => Vertices.FirstOrDefault();
        public Point3d EndPoint => Vertices.LastOrDefault();
        public double Length2D => Enumerable.Range(1, Math.Max(0, Vertices.Count - 1)).Sum(i => Flat(Vertices[i - 1]).GetDistanceTo(Flat(Vertices[i])));
        private static Point2d Flat(Point3d p) => new Point2d(p.X, p.Y);

        /// <summary>The point at a plan distance from the start, its elevation graded between the vertices.</summary>
        public Point3d GetPointAtDist(double distance)
        {
            double d = 0;
            for (int i = 1; i < Vertices.Count; i++)
            {
                var l = Flat(Vertices[i - 1]).GetDistanceTo(Flat(Vertices[i]));
                if (d + l >= distance && l > 0) { var f = (distance - d) / l; return Vertices[i - 1] + (Vertices[i] - Vertices[i - 1]) * f; }
                d += l;
            }
            if (Math.Abs(distance - d) < 1e-9 && Vertices.Count > 0) return EndPoint;
            throw new ArgumentException("the distance is beyond the feature line's end");
        }
        public void SetPointElevation(int index, double elevation) { var p = Vertices[index]; Vertices[index] = new Point3d(p.X, p.Y, elevation); }
        /// <summary>Adds an elevation point where its plan position lies on the line.</summary>
        public void InsertElevationPoint(Point3d pt)
        {
            for (int i = 1; i < Vertices.Count; i++)
            {
                Point2d a = Flat(Vertices[i - 1]), b = Flat(Vertices[i]), p = Flat(pt);
                if (Math.Abs(a.GetDistanceTo(p) + p.GetDistanceTo(b) - a.GetDistanceTo(b)) < 1e-6) { Vertices.Insert(i, pt); return; }
            }
            throw new ArgumentException("the point is not on the feature line");
        }
        /// <summary>A feature line of a curve's vertices, in the site of its name; Nothing-named sites are not found.</summary>
        public static ObjectId Create(string siteName, ObjectId curveId) => throw new NotImplementedException();

        protected override IEnumerable<Point3d> Points() => Vertices;
        public override void TransformBy(Matrix3d m) { Vertices = Vertices.Select(m.Transform).ToList(); }

        // ---------- COM ----------
        string AeccLandFeatureLine.Handle { get => Handle.ToString(); set => throw new NotSupportedException("the handle is read-only"); }
        string AeccLandFeatureLine.Layer { get => Layer; set => ComWrite(() => Layer = value); }
        string AeccLandFeatureLine.DisplayName { get => Name; set => ComWrite(() => Name = value); }
        double AeccLandFeatureLine.Length2D { get => Length2D; set => throw new NotSupportedException(); }
        object AeccLandFeatureLine.ObjectID { get => ObjectId.OldId; set => throw new NotSupportedException(); }
        double AeccLandFeatureLine.PIPointsCount { get => Vertices.Count; set => throw new NotSupportedException(); }
        double[] AeccLandFeatureLine.GetPoints(object pointType) => Vertices.SelectMany(p => new[] { p.X, p.Y, p.Z }).ToArray();
        void AeccLandFeatureLine.Delete() => ComWrite(() => Erase());
        void AeccLandFeatureLine.Update() { }
        void AeccLandFeatureLine.DeleteFeaturePoint(double[] prevInsertedPoint) => throw new NotImplementedException();
        double AeccLandFeatureLine.Get2dDistanceAtPoint(object searchPoint) => throw new NotImplementedException();
        double AeccLandFeatureLine.Get2dDistanceBetweenPoints(double[] lcLO1, double[] lcLO2) => throw new NotImplementedException();
        object AeccLandFeatureLine.GetBulgeAtPoint(double[] pt) => throw new NotImplementedException();
        double AeccLandFeatureLine.GetDeflectionAngleAtPoint(double[] coordsIn) => throw new NotImplementedException();
        void AeccLandFeatureLine.InsertFeaturePoint(double[] lcTargetData, object aeccLandFeatureLinePointPI) => throw new NotImplementedException();
        object AeccLandFeatureLine.Linetype { get => Linetype; set => ComWrite(() => Linetype = Convert.ToString(value)); }
        object AeccLandFeatureLine.LinetypeScale { get => LinetypeScale; set => ComWrite(() => LinetypeScale = Convert.ToDouble(value)); }
        object AeccLandFeatureLine.Lineweight { get => LineWeight; set => throw new NotImplementedException(); }
        object AeccLandFeatureLine.Material { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        void AeccLandFeatureLine.SetBulgeAtPoint(double[] lcLO1, double lcBulgeLeftArc) => throw new NotImplementedException();
        void AeccLandFeatureLine.SetElevationsFromOffsetSource(AeccLandFeatureLine q_PointList) => throw new NotImplementedException();
        void AeccLandFeatureLine.SetPointElevation(double[] originalPoint) => throw new NotImplementedException();
        void AeccLandFeatureLine.SetPointsElevation(double[] lcFlatData) => throw new NotImplementedException();
        object AeccLandFeatureLine.TrueColor { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
    }
}

namespace StandIn
{
    using Autodesk.Civil.DatabaseServices;
    using Autodesk.Civil.DatabaseServices.Styles;

    /// <summary>The feature lines of a site.</summary>
    public sealed class ComSiteFeatureLines : ComList<AeccLandFeatureLine>, AeccLandFeatureLines
    {
        private readonly Site site;
        internal ComSiteFeatureLines(Site s) : base(s.Database.Live<FeatureLine>().Where(f => f.SiteId == s.ObjectId), f => f.DisplayName) { site = s; }
        public new double Count => base.Count;
        public AeccLandFeatureLine this[int index] => Find(index);
        /// <summary>A feature line of a polyline's vertices (given by its old-style id), at its elevation, in this site.</summary>
        public AeccLandFeatureLine AddFromPolyline(object polylineId, object style)
        {
            var db = site.Database;
            if (!(db.TryGetObjectId(Convert.ToInt64(polylineId)).Target is Polyline pl) || pl.IsErased) throw new ArgumentException("the id is not a polyline's");
            var pts = Enumerable.Range(0, pl.NumberOfVertices).Select(pl.GetPoint3dAt).ToList();
            if (pl.Closed && pts.Count > 0) pts.Add(pts[0]);
            var f = new FeatureLine { SiteId = site.ObjectId, Vertices = pts, Layer = pl.Layer };
            if (style != null) f.StyleId = StyleBase.Named<FeatureLineStyle>(db, Convert.ToString(style))?.ObjectId ?? ObjectId.Null;
            site.ComWrite(() => ((BlockTableRecord)db.ModelSpaceId.Target).AppendEntity(f));
            items.Add(f);
            return f;
        }
    }
}
