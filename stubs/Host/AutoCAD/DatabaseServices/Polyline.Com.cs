// Host stand-in: a lightweight polyline's vertices by index through COM (AcadLWPolyline), and its offset curves.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Polyline : AcadLWPolyline
    {
        object AcadLWPolyline.this[object index] { get { var p = Vertices[Convert.ToInt32(index)]; return new[] { p.X, p.Y }; } }
        void AcadLWPolyline.Delete() => ComWrite(() => Erase());

        /// <summary>
        /// The curve at a distance to the left (positive) of this one: each line moved sideways, each arc's radius
        /// changed, joined where neighbours meet. A distance that turns an arc inside out fails.
        /// </summary>
        public DBObjectCollection GetOffsetCurves(double distance)
        {
            int n = Vertices.Count, segs = Closed ? n : n - 1;
            if (segs < 1) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "the polyline has no segments");
            var starts = new List<Point2d>(); var ends = new List<Point2d>(); var bulges = new List<double>();
            for (int i = 0; i < segs; i++)
            {
                Point2d a = Vertices[i], b = Vertices[(i + 1) % n]; double bu = Bulges[i];
                if (Math.Abs(bu) < 1e-12)
                {
                    var u = (b - a).GetNormal(); var left = new Vector2d(-u.Y, u.X) * distance;
                    starts.Add(a + left); ends.Add(b + left);
                }
                else
                {
                    double theta = 4 * Math.Atan(bu), chord = a.GetDistanceTo(b), r = chord / (2 * Math.Sin(Math.Abs(theta) / 2));
                    var m = new Point2d((a.X + b.X) / 2, (a.Y + b.Y) / 2); var u = (b - a).GetNormal();
                    var c = m + new Vector2d(-u.Y, u.X) * (r * Math.Cos(Math.Abs(theta) / 2) * Math.Sign(bu));
                    // the centre is to the left of a counter-clockwise arc: offsetting left shrinks it
                    var nr = r - Math.Sign(bu) * distance;
                    if (nr <= 0) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "the offset is larger than an arc's radius");
                    starts.Add(c + (a - c).GetNormal() * nr); ends.Add(c + (b - c).GetNormal() * nr);
                }
                bulges.Add(bu);
            }
            var pl = new Polyline { Elevation = Elevation, Normal = Normal, Layer = Layer, Closed = Closed };
            for (int i = 0; i < segs; i++)
            {
                // where two offset pieces do not meet (a line turning a corner), their meeting point is the lines' crossing
                var p = i == 0 && !Closed ? starts[0] : Meet(ends[(i + segs - 1) % segs], starts[i], bulges[(i + segs - 1) % segs], bulges[i], i);
                pl.AddVertexAt(i, p, bulges[i], 0, 0);
            }
            if (!Closed) pl.AddVertexAt(segs, ends[segs - 1], 0, 0, 0);
            return new DBObjectCollection { pl };

            Point2d Meet(Point2d endPrev, Point2d startNext, double bPrev, double bNext, int i)
            {
                if (endPrev.GetDistanceTo(startNext) < 1e-9 || Math.Abs(bPrev) > 1e-12 || Math.Abs(bNext) > 1e-12) return startNext;
                Point2d a0 = starts[(i + segs - 1) % segs], b0 = startNext; Vector2d d0 = endPrev - a0, d1 = ends[i] - startNext;
                var den = d0.X * d1.Y - d0.Y * d1.X;
                if (Math.Abs(den) < 1e-12) return startNext;
                var t = ((b0.X - a0.X) * d1.Y - (b0.Y - a0.Y) * d1.X) / den;
                return a0 + d0 * t;
            }
        }
    }
}
