// Host stand-in: the COM automation faces of lightweight and 3D polylines (AcadLWPolyline, Acad3DPolyline): the
// same objects as the managed side.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Polyline : AcadLWPolyline
    {
        object AcadLWPolyline.Coordinates
        {
            get => Vertices.SelectMany(v => new[] { v.X, v.Y }).ToArray();
            set
            {
                var v = ((Array)value).Cast<object>().Select(Convert.ToDouble).ToArray();
                ComWrite(() =>
                {
                    Vertices = Enumerable.Range(0, v.Length / 2).Select(i => new Point2d(v[2 * i], v[2 * i + 1])).ToList();
                    while (Bulges.Count < Vertices.Count) Bulges.Add(0);
                    if (Bulges.Count > Vertices.Count) Bulges.RemoveRange(Vertices.Count, Bulges.Count - Vertices.Count);
                });
            }
        }
        double AcadLWPolyline.GetBulge(int index) => GetBulgeAt(index);
        /// <summary>
        /// This throws in the stub, while the host's AcadLWPolyline.IntersectWith returns the
        /// crossing points as an array of coordinates.
        /// </summary>
        object AcadLWPolyline.IntersectWith(AcadEntity other, object extendOption) => throw new NotImplementedException("the stand-in does not serve IntersectWith through COM yet");
        /// <summary>
        /// The polyline moved sideways by a distance, to the left of its direction for a positive one (into a
        /// counter-clockwise ring), each corner where the moved sides meet; added beside it. Sides are taken straight.
        /// </summary>
        object AcadLWPolyline.Offset(double distance)
        {
            // Bulges are dropped here: every offset vertex gets bulge 0, so an arc side comes back
            // as a straight side, whereas the host offsets an arc as an arc.
            var v = Vertices; int n = v.Count;
            if (n < 2) throw new ArgumentException("a polyline of fewer than two vertices cannot be offset");
            bool repeatsStart = !Closed && n > 2 && v[0].GetDistanceTo(v[n - 1]) < 1e-9;
            bool ring = Closed || repeatsStart;
            var pts = repeatsStart ? v.Take(n - 1).ToList() : v.ToList();
            int m = pts.Count;
            (Point2d a, Point2d b) Side(int i)
            {
                Point2d a = pts[i], b = pts[(i + 1) % m];
                double len = a.GetDistanceTo(b), nx = -(b.Y - a.Y) / len * distance, ny = (b.X - a.X) / len * distance;
                return (new Point2d(a.X + nx, a.Y + ny), new Point2d(b.X + nx, b.Y + ny));
            }
            Point2d Corner((Point2d a, Point2d b) s, (Point2d a, Point2d b) t)
            {
                double dx1 = s.b.X - s.a.X, dy1 = s.b.Y - s.a.Y, dx2 = t.b.X - t.a.X, dy2 = t.b.Y - t.a.Y, den = dx1 * dy2 - dy1 * dx2;
                if (Math.Abs(den) < 1e-12) return t.a;
                double f = ((t.a.X - s.a.X) * dy2 - (t.a.Y - s.a.Y) * dx2) / den;
                return new Point2d(s.a.X + dx1 * f, s.a.Y + dy1 * f);
            }
            var result = new List<Point2d>();
            for (int j = 0; j < m; j++)
            {
                if (!ring && j == 0) result.Add(Side(0).a);
                else if (!ring && j == m - 1) result.Add(Side(m - 2).b);
                else result.Add(Corner(Side((j - 1 + m) % m), Side(j)));
            }
            if (repeatsStart) result.Add(result[0]);
            var p = new Polyline { Closed = Closed, Elevation = Elevation, Layer = Layer };
            for (int i = 0; i < result.Count; i++) p.AddVertexAt(i, result[i], 0, 0, 0);
            Database.AddObject(p, OwnerId);
            return new object[] { p };
        }
    }

    public partial class Polyline3d : Acad3DPolyline
    {
        object Acad3DPolyline.Coordinates
        {
            get => this.Cast<ObjectId>().SelectMany(i => ComPoint(((PolylineVertex3d)i.Target).Position)).ToArray();
            set
            {
                var v = ((Array)value).Cast<object>().Select(Convert.ToDouble).ToArray();
                foreach (var i in this.Cast<ObjectId>().ToList()) i.Target.Erase();
                for (int k = 0; k + 2 < v.Length; k += 3) AppendVertex(new PolylineVertex3d(new Point3d(v[k], v[k + 1], v[k + 2])));
            }
        }
        void Acad3DPolyline.Move(double[] fromPoint, double[] toPoint) => ComWrite(() => TransformBy(Matrix3d.Displacement(ComPoint(toPoint) - ComPoint(fromPoint))));
    }
}
