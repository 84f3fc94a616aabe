// Host stand-in: the triangulated irregular network behind the civil add-on's TIN and TIN volume surfaces
// (stand-in only, no host type): a Delaunay triangulation of points, clipped by boundaries, with elevation
// lookup, contours at an elevation, the border, and cut/fill integration.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    internal sealed class Tin
    {
        public readonly List<Point3d> V = new List<Point3d>();
        public readonly List<int[]> T = new List<int[]>();

        /// <summary>
        /// Triangulates the points (one per XY, the last given wins); points outside a data-clip boundary are
        /// left out, and triangles whose centroid lies outside the outer boundaries or inside a hide boundary are dropped.
        /// </summary>
        public static Tin Build(IEnumerable<Point3d> points, IList<List<Point2d>> outer = null, IList<List<Point2d>> clip = null, IList<List<Point2d>> hide = null, Func<double, double, bool> keep = null)
        {
            var tin = new Tin();
            var byXY = new Dictionary<(long, long), int>();
            foreach (var p in points)
            {
                if (double.IsNaN(p.Z) || double.IsInfinity(p.Z)) continue;
                if (clip != null && clip.Count > 0 && !clip.Any(b => Inside(b, p.X, p.Y) || OnRing(b, p.X, p.Y))) continue;
                var k = (Key(p.X), Key(p.Y));
                if (byXY.TryGetValue(k, out var i)) tin.V[i] = p; else { byXY[k] = tin.V.Count; tin.V.Add(p); }
            }
            // The triangulation here has no constrained edges, so breakline points only add
            // vertices and no edge is forced along a breakline. In the civil add-on, by contrast,
            // a breakline fixes triangle edges along its path.
            tin.Triangulate();
            // A triangle that crosses an outer or hide boundary is kept or dropped whole,
            // depending on where its centroid falls. The civil add-on instead either removes the
            // crossing triangles or, for a non-destructive boundary, clips them along the boundary
            // line.
            if (outer != null && outer.Count > 0) tin.T.RemoveAll(t => !outer.Any(b => Inside(b, tin.Cx(t), tin.Cy(t))));
            if (hide != null && hide.Count > 0) tin.T.RemoveAll(t => hide.Any(b => Inside(b, tin.Cx(t), tin.Cy(t))));
            if (keep != null) tin.T.RemoveAll(t => !keep(tin.Cx(t), tin.Cy(t)));
            return tin;
        }

        private static long Key(double d) => (long)Math.Round(d * 1e6);
        private double Cx(int[] t) => (V[t[0]].X + V[t[1]].X + V[t[2]].X) / 3;
        private double Cy(int[] t) => (V[t[0]].Y + V[t[1]].Y + V[t[2]].Y) / 3;

        /// <summary>Bowyer-Watson: each point replaces the triangles whose circumcircle holds it.</summary>
        private void Triangulate()
        {
            int n = V.Count;
            if (n < 3) return;
            double minX = V.Min(p => p.X), minY = V.Min(p => p.Y), maxX = V.Max(p => p.X), maxY = V.Max(p => p.Y);
            double d = Math.Max(maxX - minX, maxY - minY) * 20 + 1, mx = (minX + maxX) / 2, my = (minY + maxY) / 2;
            var pts = V.Select(p => new Point2d(p.X, p.Y)).ToList();
            pts.Add(new Point2d(mx - d, my - d)); pts.Add(new Point2d(mx + d, my - d)); pts.Add(new Point2d(mx, my + d));
            var tris = new List<int[]> { new[] { n, n + 1, n + 2 } };
            for (int i = 0; i < n; i++)
            {
                var p = pts[i];
                var bad = tris.Where(t => InCircle(pts[t[0]], pts[t[1]], pts[t[2]], p)).ToList();
                var edges = new Dictionary<(int, int), int>();
                foreach (var t in bad)
                    for (int e = 0; e < 3; e++)
                    {
                        int a = t[e], b = t[(e + 1) % 3];
                        var k = a < b ? (a, b) : (b, a);
                        edges[k] = edges.TryGetValue(k, out var c) ? c + 1 : 1;
                    }
                tris.RemoveAll(t => bad.Contains(t));
                foreach (var t in bad)
                    for (int e = 0; e < 3; e++)
                    {
                        int a = t[e], b = t[(e + 1) % 3];
                        if (edges[a < b ? (a, b) : (b, a)] == 1) tris.Add(new[] { a, b, i });
                    }
            }
            foreach (var t in tris)
            {
                if (t.Any(k => k >= n)) continue;
                if (Math.Abs(Cross(pts[t[0]], pts[t[1]], pts[t[2]])) < 1e-12) continue;
                T.Add(Cross(pts[t[0]], pts[t[1]], pts[t[2]]) > 0 ? t : new[] { t[0], t[2], t[1] });
            }
        }

        private static double Cross(Point2d a, Point2d b, Point2d c) => (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);

        private static bool InCircle(Point2d a, Point2d b, Point2d c, Point2d p)
        {
            if (Cross(a, b, c) < 0) { var x = b; b = c; c = x; }
            double ax = a.X - p.X, ay = a.Y - p.Y, bx = b.X - p.X, by = b.Y - p.Y, cx = c.X - p.X, cy = c.Y - p.Y;
            return (ax * ax + ay * ay) * (bx * cy - cx * by) - (bx * bx + by * by) * (ax * cy - cx * ay) + (cx * cx + cy * cy) * (ax * by - bx * ay) > 1e-12;
        }

        /// <summary>Point-in-polygon by crossings (a closed ring without its closing vertex, or with it).</summary>
        public static bool Inside(IList<Point2d> ring, double x, double y)
        {
            bool inside = false;
            for (int i = 0, j = ring.Count - 1; i < ring.Count; j = i++)
            {
                var a = ring[i]; var b = ring[j];
                if ((a.Y > y) != (b.Y > y) && x < (b.X - a.X) * (y - a.Y) / (b.Y - a.Y) + a.X) inside = !inside;
            }
            return inside;
        }

        /// <summary>Whether a point lies on an edge of a ring.</summary>
        public static bool OnRing(IList<Point2d> r, double x, double y)
        {
            var p = new Point2d(x, y);
            for (int i = 0; i < r.Count; i++)
            {
                Point2d a = r[i], b = r[(i + 1) % r.Count];
                if (Math.Abs(a.GetDistanceTo(p) + p.GetDistanceTo(b) - a.GetDistanceTo(b)) < 1e-7) return true;
            }
            return false;
        }

        /// <summary>The elevation at a point of the plan, or null where no triangle covers it.</summary>
        public double? ElevationAt(double x, double y)
        {
            foreach (var t in T)
            {
                Point3d a = V[t[0]], b = V[t[1]], c = V[t[2]];
                double det = (b.X - a.X) * (c.Y - a.Y) - (c.X - a.X) * (b.Y - a.Y);
                double u = ((x - a.X) * (c.Y - a.Y) - (c.X - a.X) * (y - a.Y)) / det;
                double v = ((b.X - a.X) * (y - a.Y) - (x - a.X) * (b.Y - a.Y)) / det;
                const double eps = -1e-9;
                if (u >= eps && v >= eps && u + v <= 1 - eps) return a.Z + u * (b.Z - a.Z) + v * (c.Z - a.Z);
            }
            return null;
        }

        /// <summary>Contour lines at an elevation: segments across the triangles joined into polylines (closed when they meet).</summary>
        public List<(List<Point2d> pts, bool closed)> ContoursAt(double z)
        {
            var segs = new List<(Point2d, Point2d)>();
            foreach (var t in T)
            {
                var cut = new List<Point2d>();
                for (int e = 0; e < 3; e++)
                {
                    Point3d a = V[t[e]], b = V[t[(e + 1) % 3]];
                    double za = a.Z == z ? z + 1e-9 : a.Z, zb = b.Z == z ? z + 1e-9 : b.Z;
                    if ((za - z) * (zb - z) < 0) { double f = (z - za) / (zb - za); cut.Add(new Point2d(a.X + (b.X - a.X) * f, a.Y + (b.Y - a.Y) * f)); }
                }
                if (cut.Count == 2) segs.Add((cut[0], cut[1]));
            }
            return Chain(segs);
        }

        /// <summary>The outer edges (used by one triangle only) joined into closed rings.</summary>
        public List<List<Point3d>> Border()
        {
            var count = new Dictionary<(int, int), int>();
            foreach (var t in T) for (int e = 0; e < 3; e++) { int a = t[e], b = t[(e + 1) % 3]; var k = a < b ? (a, b) : (b, a); count[k] = count.TryGetValue(k, out var c) ? c + 1 : 1; }
            var next = new Dictionary<int, int>();
            foreach (var t in T) for (int e = 0; e < 3; e++) { int a = t[e], b = t[(e + 1) % 3]; if (count[a < b ? (a, b) : (b, a)] == 1) next[a] = b; }
            var rings = new List<List<Point3d>>();
            while (next.Count > 0)
            {
                int start = next.Keys.First(), cur = start; var ring = new List<Point3d>();
                while (next.TryGetValue(cur, out var nx)) { ring.Add(V[cur]); next.Remove(cur); cur = nx; if (cur == start) break; }
                rings.Add(ring);
            }
            return rings;
        }

        private static List<(List<Point2d>, bool)> Chain(List<(Point2d a, Point2d b)> segs)
        {
            const double tol = 1e-7;
            var result = new List<(List<Point2d>, bool)>();
            var left = new List<(Point2d a, Point2d b)>(segs);
            while (left.Count > 0)
            {
                var line = new List<Point2d> { left[0].a, left[0].b }; left.RemoveAt(0);
                bool grown = true;
                while (grown)
                {
                    grown = false;
                    for (int i = 0; i < left.Count; i++)
                    {
                        var s = left[i]; var end = line[line.Count - 1]; var start = line[0];
                        if (s.a.GetDistanceTo(end) < tol) line.Add(s.b);
                        else if (s.b.GetDistanceTo(end) < tol) line.Add(s.a);
                        else if (s.b.GetDistanceTo(start) < tol) line.Insert(0, s.a);
                        else if (s.a.GetDistanceTo(start) < tol) line.Insert(0, s.b);
                        else continue;
                        left.RemoveAt(i); grown = true; break;
                    }
                }
                bool closed = line.Count > 3 && line[0].GetDistanceTo(line[line.Count - 1]) < tol;
                if (closed) line.RemoveAt(line.Count - 1);
                result.Add((line, closed));
            }
            return result;
        }

        /// <summary>Plan area of the triangles.</summary>
        public double Area2d => T.Sum(t => Math.Abs(Cross(P2(t[0]), P2(t[1]), P2(t[2]))) / 2);
        private Point2d P2(int i) => new Point2d(V[i].X, V[i].Y);

        /// <summary>The integral of max(z, 0) (fill) and of max(-z, 0) (cut) over the triangles, z taken as a depth.</summary>
        public (double fill, double cut) Volumes()
        {
            double fill = 0, cut = 0;
            foreach (var t in T) { fill += Positive(V[t[0]], V[t[1]], V[t[2]], 1); cut += Positive(V[t[0]], V[t[1]], V[t[2]], -1); }
            return (fill, cut);
        }

        /// <summary>The integral over a triangle of the part of sign * z above zero: the triangle is clipped at z = 0.</summary>
        private static double Positive(Point3d a, Point3d b, Point3d c, int sign)
        {
            var ring = new[] { a, b, c }.Select(p => new Point3d(p.X, p.Y, sign * p.Z)).ToList();
            var poly = new List<Point3d>();
            for (int i = 0; i < 3; i++)
            {
                var p = ring[i]; var q = ring[(i + 1) % 3];
                if (p.Z >= 0) poly.Add(p);
                if ((p.Z > 0 && q.Z < 0) || (p.Z < 0 && q.Z > 0)) { double f = p.Z / (p.Z - q.Z); poly.Add(new Point3d(p.X + (q.X - p.X) * f, p.Y + (q.Y - p.Y) * f, 0)); }
            }
            double v = 0;
            for (int i = 1; i + 1 < poly.Count; i++)
            {
                Point3d p0 = poly[0], p1 = poly[i], p2 = poly[i + 1];
                double area = Math.Abs((p1.X - p0.X) * (p2.Y - p0.Y) - (p2.X - p0.X) * (p1.Y - p0.Y)) / 2;
                v += area * (p0.Z + p1.Z + p2.Z) / 3;
            }
            return v;
        }
    }
}
