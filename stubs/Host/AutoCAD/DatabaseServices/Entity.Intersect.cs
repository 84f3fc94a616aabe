// Host stand-in: Entity.IntersectWith of the CAD host (Autodesk.AutoCAD.DatabaseServices): the points where two
// entities cross in plan, as plan points (Z 0). Lines, polylines (arcs as 32 chords each), 3D polylines and pressure
// pipes take part. A single straight entity may be extended (Intersect.Extend...).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class Entity
    {
        /// <summary>Stand-in only: the entity's path as straight pieces through these points (Nothing when it has none).</summary>
        internal virtual List<Point3d> PlanPath() => null;

        public void IntersectWith(Entity other, Intersect option, Point3dCollection points, long thisGraphicSystemMarker, long otherGraphicSystemMarker) =>
            IntersectWith(other, option, points, IntPtr.Zero, IntPtr.Zero);
        public void IntersectWith(Entity other, Intersect option, Point3dCollection points, IntPtr thisGraphicSystemMarker, IntPtr otherGraphicSystemMarker)
        {
            // Any other entity, a circle among them, throws NotSupportedException in this stub,
            // where the host finds its crossings.
            var a = PlanPath() ?? throw new NotSupportedException("intersections of a " + GetType().Name);
            var b = other.PlanPath() ?? throw new NotSupportedException("intersections of a " + other.GetType().Name);
            bool extA = (option == Intersect.ExtendThis || option == Intersect.ExtendBoth) && a.Count == 2;
            bool extB = (option == Intersect.ExtendArgument || option == Intersect.ExtendBoth) && b.Count == 2;
            for (int i = 0; i + 1 < a.Count; i++)
                for (int j = 0; j + 1 < b.Count; j++)
                {
                    Point3d p = a[i], q = a[i + 1], r = b[j], s = b[j + 1];
                    double dx = q.X - p.X, dy = q.Y - p.Y, ex = s.X - r.X, ey = s.Y - r.Y;
                    double den = dx * ey - dy * ex;
                    if (Math.Abs(den) < 1e-12) continue;
                    double t = ((r.X - p.X) * ey - (r.Y - p.Y) * ex) / den, u = ((r.X - p.X) * dy - (r.Y - p.Y) * dx) / den;
                    const double tol = 1e-9;
                    if (!extA && (t < -tol || t > 1 + tol)) continue;
                    if (!extB && (u < -tol || u > 1 + tol)) continue;
                    var hit = new Point3d(p.X + (q.X - p.X) * t, p.Y + (q.Y - p.Y) * t, 0);
                    if (!points.Cast<Point3d>().Any(x => x.DistanceTo(hit) < 1e-8)) points.Add(hit);
                }
        }
    }

    public partial class Line { internal override List<Point3d> PlanPath() => new List<Point3d> { Start, End }; }

    public partial class Polyline
    {
        internal override List<Point3d> PlanPath()
        {
            var l = new List<Point3d>();
            for (int i = 0; i < Segments; i++)
            {
                int n = Math.Abs(Bulges[i]) < 1e-12 ? 1 : 32;
                // Each arc becomes 32 chords, so a crossing with an arc lies on a chord, slightly
                // off the true arc, unlike the host, which gives exact points on the arc.
                for (int k = 0; k < n; k++) l.Add(GetPointAtParameter(i + (double)k / n));
            }
            if (Vertices.Count > 0) l.Add(GetPointAtParameter(Segments));
            return l;
        }
    }

    public partial class Polyline3d
    {
        internal override List<Point3d> PlanPath() => Enumerable.Range(0, Segments + (Pts.Count > 0 ? 1 : 0)).Select(i => GetPointAtParameter(i)).ToList();
    }
}
