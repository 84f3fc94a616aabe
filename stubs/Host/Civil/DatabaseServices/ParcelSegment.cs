// Host stand-in: Autodesk.Civil.DatabaseServices.ParcelSegment, part of the civil add-on: a lot line of a site,
// vertices with bulges. It explodes to a polyline; its COM face (AeccParcelSegment) lists its line and curve
// elements. The site's COM collection of segments (AeccParcelSegments) adds and removes them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbLotLine", "AECC_PARCEL_SEGMENT")]
    public partial class ParcelSegment : Entity, AeccParcelSegment, ISiteMember
    {
        public ObjectId SiteId { get; set; }
        [Persisted] internal List<Point2d> Vertices { get; set; } = new List<Point2d>();
        [Persisted] internal List<double> Bulges { get; set; } = new List<double>();
        private double BulgeAt(int i) => i < Bulges.Count ? Bulges[i] : 0;

        /// <summary>The segment as one (not yet added) polyline on the segment's layer.</summary>
        public void Explode(DBObjectCollection objColl)
        {
            var p = new Polyline { Layer = Layer };
            for (int i = 0; i < Vertices.Count; i++) p.AddVertexAt(i, Vertices[i], BulgeAt(i), 0, 0);
            objColl.Add(p);
        }

        /// <summary>True when an edge (a to b) runs along one element of this segment, in either direction.</summary>
        internal bool Holds(Point2d a, Point2d b, double bulge)
        {
            const double tol = 1e-6;
            for (int i = 0; i + 1 < Vertices.Count; i++)
            {
                Point2d s = Vertices[i], e = Vertices[i + 1]; var bu = BulgeAt(i);
                if (Math.Abs(bu) > 1e-12 || Math.Abs(bulge) > 1e-12)
                {
                    if ((s.GetDistanceTo(a) < tol && e.GetDistanceTo(b) < tol && Math.Abs(bu - bulge) < tol) || (s.GetDistanceTo(b) < tol && e.GetDistanceTo(a) < tol && Math.Abs(bu + bulge) < tol)) return true;
                    continue;
                }
                if (OnLine(s, e, a, tol) && OnLine(s, e, b, tol)) return true;
            }
            return false;
        }
        private static bool OnLine(Point2d s, Point2d e, Point2d p, double tol)
        {
            double len = s.GetDistanceTo(e); if (len < tol) return p.GetDistanceTo(s) < tol;
            double t = ((p.X - s.X) * (e.X - s.X) + (p.Y - s.Y) * (e.Y - s.Y)) / (len * len);
            double cross = Math.Abs((p.X - s.X) * (e.Y - s.Y) - (p.Y - s.Y) * (e.X - s.X)) / len;
            return cross < tol && t > -tol / len && t < 1 + tol / len;
        }

        private List<AeccParcelSegmentElement> Elements() =>
            Enumerable.Range(0, Math.Max(0, Vertices.Count - 1)).Select(i => StandIn.ParcelElement.Of(Vertices[i], Vertices[i + 1], BulgeAt(i), this)).ToList();
        int AeccParcelSegment.Count => Math.Max(0, Vertices.Count - 1);
        AeccParcelSegmentElement AeccParcelSegment.this[object index] => Elements()[Convert.ToInt32(index)];
        IEnumerator IEnumerable.GetEnumerator() => Elements().GetEnumerator();
        protected override IEnumerable<Point3d> Points() => Vertices.Select(v => new Point3d(v.X, v.Y, 0));
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < Vertices.Count; i++) { var p = m.Transform(new Point3d(Vertices[i].X, Vertices[i].Y, 0)); Vertices[i] = new Point2d(p.X, p.Y); } }
    }
}

namespace StandIn
{
    public partial class ComParcelSegments : ComList<AeccParcelSegment>, AeccParcelSegments
    {
        private readonly Autodesk.Civil.DatabaseServices.Site site;
        public ComParcelSegments(Autodesk.Civil.DatabaseServices.Site site) : base(site.Members<Autodesk.Civil.DatabaseServices.ParcelSegment>()) { this.site = site; }

        private AeccParcelSegment Add(IEnumerable<Point2d> vertices, IEnumerable<double> bulges, string layer)
        {
            var seg = new Autodesk.Civil.DatabaseServices.ParcelSegment { SiteId = site.ObjectId, Vertices = vertices.ToList(), Bulges = bulges.ToList(), Layer = layer ?? "" };
            if (seg.Vertices.Count < 2 || seg.Vertices[0].GetDistanceTo(seg.Vertices[seg.Vertices.Count - 1]) < 1e-9 && seg.Vertices.Count == 2)
                throw new System.Runtime.InteropServices.COMException("a parcel segment needs two distinct points");
            site.Database.AddObject(seg, site.Database.ModelSpaceId);
            return seg;
        }
        public AeccParcelSegment AddLine(double startX, double startY, double endX, double endY) =>
            Add(new[] { new Point2d(startX, startY), new Point2d(endX, endY) }, new[] { 0.0, 0.0 }, null);
        public AeccParcelSegment AddCurve(double startX, double startY, double bulge, double endX, double endY) =>
            Add(new[] { new Point2d(startX, startY), new Point2d(endX, endY) }, new[] { bulge, 0.0 }, null);
        /// <summary>A segment with the geometry of a polyline, line or arc.</summary>
        public AeccParcelSegment AddFromEntity(Autodesk.AutoCAD.Interop.Common.AcadEntity entity, bool eraseEntity)
        {
            AeccParcelSegment seg;
            switch (entity)
            {
                case Polyline p: seg = Add(p.Vertices, p.Bulges, p.Layer); break;
                case Line l: seg = Add(new[] { new Point2d(l.Start.X, l.Start.Y), new Point2d(l.End.X, l.End.Y) }, new[] { 0.0, 0.0 }, l.Layer); break;
                case Arc a:
                    var s = a.StartPoint; var e = a.EndPoint;
                    seg = Add(new[] { new Point2d(s.X, s.Y), new Point2d(e.X, e.Y) }, new[] { Math.Tan(a.TotalAngle / 4), 0.0 }, a.Layer); break;
                default: throw new System.Runtime.InteropServices.COMException("a parcel segment is made from a line, arc or polyline");
            }
            if (eraseEntity) ((DBObject)entity).Erase();
            return seg;
        }
        public void Remove(AeccParcelSegment segment) => ((DBObject)segment).Erase();
        AeccParcelSegment AeccParcelSegments.this[object index] => Find(index);
    }
}
