// Host stand-in: the CAD host's geometry library (points, vectors, matrices, simple curves), real math.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;

namespace Autodesk.AutoCAD.Geometry
{
    public partial class Tolerance
    {
        public static Tolerance Global { get; } = new Tolerance(1e-10, 1e-10);
        public Tolerance(double equalVector, double equalPoint) { EqualVector = equalVector; EqualPoint = equalPoint; }
        public double EqualVector { get; }
        public double EqualPoint { get; }
    }

    public partial struct Point2d
    {
        public Point2d(double x, double y) { X = x; Y = y; }
        public Point2d(double[] xy) : this(xy[0], xy[1]) { }
        public double X { get; }
        public double Y { get; }
        public static Point2d Origin => new Point2d(0, 0);
        public double this[int i] => i == 0 ? X : Y;
        public double GetDistanceTo(Point2d p) => Math.Sqrt((p.X - X) * (p.X - X) + (p.Y - Y) * (p.Y - Y));
        public Vector2d GetVectorTo(Point2d p) => new Vector2d(p.X - X, p.Y - Y);
        public Point3d Convert3d() => new Point3d(X, Y, 0);
        public double[] ToArray() => new[] { X, Y };
        public bool IsEqualTo(Point2d p) => GetDistanceTo(p) <= Tolerance.Global.EqualPoint;
        public bool IsEqualTo(Point2d p, Tolerance t) => GetDistanceTo(p) <= t.EqualPoint;
        public Point2d Add(Vector2d v) => new Point2d(X + v.X, Y + v.Y);
        public static Point2d operator +(Point2d p, Vector2d v) => new Point2d(p.X + v.X, p.Y + v.Y);
        public static Point2d operator -(Point2d p, Vector2d v) => new Point2d(p.X - v.X, p.Y - v.Y);
        public static Vector2d operator -(Point2d a, Point2d b) => new Vector2d(a.X - b.X, a.Y - b.Y);
        public static bool operator ==(Point2d a, Point2d b) => a.X == b.X && a.Y == b.Y;
        public static bool operator !=(Point2d a, Point2d b) => !(a == b);
        public override bool Equals(object o) => o is Point2d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 31);
        public override string ToString() => "(" + Fmt(X) + "," + Fmt(Y) + ")";
        internal static string Fmt(double d) => d.ToString("0.##########", CultureInfo.InvariantCulture);
    }

    public partial struct Point3d
    {
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Point3d(double[] xyz) : this(xyz[0], xyz[1], xyz.Length > 2 ? xyz[2] : 0) { }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public static Point3d Origin => new Point3d(0, 0, 0);
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public double Coordinate(int i) => this[i];
        public double DistanceTo(Point3d p) => Math.Sqrt((p.X - X) * (p.X - X) + (p.Y - Y) * (p.Y - Y) + (p.Z - Z) * (p.Z - Z));
        public Vector3d GetVectorTo(Point3d p) => new Vector3d(p.X - X, p.Y - Y, p.Z - Z);
        /// <summary>
        /// The plane is ignored and Z is simply dropped, so X and Y come back unchanged; the host's
        /// Convert2d gives the point's coordinates in the plane's own coordinate system.
        /// </summary>
        public Point2d Convert2d(Plane plane) => new Point2d(X, Y);
        public Point3d TransformBy(Matrix3d m) => m.Transform(this);
        public Point3d Add(Vector3d v) => this + v;
        public Point3d Subtract(Vector3d v) => this - v;
        public double[] ToArray() => new[] { X, Y, Z };
        public bool IsEqualTo(Point3d p) => DistanceTo(p) <= Tolerance.Global.EqualPoint;
        public bool IsEqualTo(Point3d p, Tolerance t) => DistanceTo(p) <= t.EqualPoint;
        public static Point3d operator +(Point3d p, Vector3d v) => new Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z);
        public static Point3d operator -(Point3d p, Vector3d v) => new Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z);
        public static Vector3d operator -(Point3d a, Point3d b) => new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static bool operator ==(Point3d a, Point3d b) => a.X == b.X && a.Y == b.Y && a.Z == b.Z;
        public static bool operator !=(Point3d a, Point3d b) => !(a == b);
        public override bool Equals(object o) => o is Point3d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 31) ^ (Z.GetHashCode() * 17);
        public override string ToString() => "(" + Point2d.Fmt(X) + "," + Point2d.Fmt(Y) + "," + Point2d.Fmt(Z) + ")";
    }

    public partial struct Vector2d
    {
        public Vector2d(double x, double y) { X = x; Y = y; }
        public double X { get; }
        public double Y { get; }
        public double Length => Math.Sqrt(X * X + Y * Y);
        /// <summary>Angle from the X axis, 0 to 2 pi.</summary>
        public double Angle { get { var a = Math.Atan2(Y, X); return a < 0 ? a + 2 * Math.PI : a; } }
        public Vector2d GetNormal() { var l = Length; return l == 0 ? this : new Vector2d(X / l, Y / l); }
        public Vector2d GetPerpendicularVector() => new Vector2d(-Y, X);
        public double DotProduct(Vector2d v) => X * v.X + Y * v.Y;
        public double GetAngleTo(Vector2d v) => Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(v) / (Length * v.Length))));
        public bool IsParallelTo(Vector2d v) => Math.Abs(X * v.Y - Y * v.X) <= 1e-9 * Math.Max(1, Length * v.Length);
        public static Vector2d operator *(Vector2d v, double s) => new Vector2d(v.X * s, v.Y * s);
        public static Vector2d operator *(double s, Vector2d v) => v * s;
        public static Vector2d operator +(Vector2d a, Vector2d b) => new Vector2d(a.X + b.X, a.Y + b.Y);
        public static Vector2d operator -(Vector2d a) => new Vector2d(-a.X, -a.Y);
        public override string ToString() => "(" + Point2d.Fmt(X) + "," + Point2d.Fmt(Y) + ")";
    }

    public partial struct Vector3d
    {
        public Vector3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public static Vector3d XAxis => new Vector3d(1, 0, 0);
        public static Vector3d YAxis => new Vector3d(0, 1, 0);
        public static Vector3d ZAxis => new Vector3d(0, 0, 1);
        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);
        public Vector3d GetNormal() { var l = Length; return l == 0 ? this : new Vector3d(X / l, Y / l, Z / l); }
        public double DotProduct(Vector3d v) => X * v.X + Y * v.Y + Z * v.Z;
        public Vector3d CrossProduct(Vector3d v) => new Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);
        public Vector3d GetPerpendicularVector() => Math.Abs(X) < 0.9 ? CrossProduct(XAxis).GetNormal() : CrossProduct(YAxis).GetNormal();
        public Vector3d Negate() => -this;
        public Vector3d TransformBy(Matrix3d m) => m.Transform(this);
        public Vector3d MultiplyBy(double s) => this * s;
        public Vector3d DivideBy(double s) => new Vector3d(X / s, Y / s, Z / s);
        /// <summary>
        /// As in Point3d.Convert2d here, the plane is ignored and only X and Y are kept, whereas
        /// the host gives the vector's components in the plane's coordinate system.
        /// </summary>
        public Vector2d Convert2d(Plane plane) => new Vector2d(X, Y);
        public bool IsParallelTo(Vector3d v) => CrossProduct(v).Length <= 1e-9 * Math.Max(1, Length * v.Length);
        public double GetAngleTo(Vector3d v) => Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(v) / (Length * v.Length))));
        /// <summary>Signed angle to v measured counter-clockwise about the reference normal, 0 to 2 pi.</summary>
        public double GetAngleTo(Vector3d v, Vector3d normal)
        {
            var a = GetAngleTo(v);
            return CrossProduct(v).DotProduct(normal) < 0 ? 2 * Math.PI - a : a;
        }
        /// <summary>Angle of the vector's projection onto the plane, from the plane's X direction, 0 to 2 pi.</summary>
        public double AngleOnPlane(Plane plane)
        {
            var n = plane.Normal.GetNormal();
            var p = this - n * DotProduct(n);
            var x = n.GetPerpendicularVector();
            if (n.IsParallelTo(ZAxis)) x = XAxis;
            var y = n.CrossProduct(x);
            var a = Math.Atan2(p.DotProduct(y), p.DotProduct(x));
            return a < 0 ? a + 2 * Math.PI : a;
        }
        public static Vector3d operator *(Vector3d v, double s) => new Vector3d(v.X * s, v.Y * s, v.Z * s);
        public static Vector3d operator *(double s, Vector3d v) => v * s;
        public static Vector3d operator /(Vector3d v, double s) => new Vector3d(v.X / s, v.Y / s, v.Z / s);
        public static Vector3d operator +(Vector3d a, Vector3d b) => new Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
        public static Vector3d operator -(Vector3d a, Vector3d b) => new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static Vector3d operator -(Vector3d a) => new Vector3d(-a.X, -a.Y, -a.Z);
        public static bool operator ==(Vector3d a, Vector3d b) => a.X == b.X && a.Y == b.Y && a.Z == b.Z;
        public static bool operator !=(Vector3d a, Vector3d b) => !(a == b);
        public override bool Equals(object o) => o is Vector3d v && v == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 31) ^ (Z.GetHashCode() * 17);
        public override string ToString() => "(" + Point2d.Fmt(X) + "," + Point2d.Fmt(Y) + "," + Point2d.Fmt(Z) + ")";
    }

    public partial struct Scale3d
    {
        public Scale3d(double s) : this(s, s, s) { }
        public Scale3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public override string ToString() => "(" + Point2d.Fmt(X) + "," + Point2d.Fmt(Y) + "," + Point2d.Fmt(Z) + ")";
    }

    /// <summary>A 4x4 affine transformation, row-major, acting on column vectors.</summary>
    public partial struct Matrix3d
    {
        private readonly double[] m;
        private Matrix3d(double[] v) { m = v; }
        /// <summary>
        /// A default Matrix3d, whose array is null, acts as the identity in this stub; in the host,
        /// Matrix3d is a plain value type, so its default is all zeros.
        /// </summary>
        private double[] M => m ?? new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        public double this[int row, int col] => M[row * 4 + col];
        public static Matrix3d Identity => new Matrix3d(new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 });
        public static Matrix3d Displacement(Vector3d v) => new Matrix3d(new double[] { 1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1 });
        public static Matrix3d Scaling(double s, Point3d center)
        {
            return new Matrix3d(new double[] { s, 0, 0, center.X * (1 - s), 0, s, 0, center.Y * (1 - s), 0, 0, s, center.Z * (1 - s), 0, 0, 0, 1 });
        }
        /// <summary>Rotation by angle (counter-clockwise) about an axis through a point.</summary>
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
        {
            var a = axis.GetNormal();
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            double x = a.X, y = a.Y, z = a.Z;
            var r = new double[] {
                t * x * x + c, t * x * y - s * z, t * x * z + s * y, 0,
                t * x * y + s * z, t * y * y + c, t * y * z - s * x, 0,
                t * x * z - s * y, t * y * z + s * x, t * z * z + c, 0,
                0, 0, 0, 1 };
            var rot = new Matrix3d(r);
            var moved = rot.Transform(center);
            return Displacement(center - moved) * rot;
        }
        public static Matrix3d Mirroring(Line3d line)
        {
            var d = (line.EndPoint - line.StartPoint).GetNormal();
            var p = line.StartPoint;
            // reflection across the vertical plane through the line
            double a = d.X, b = d.Y;
            var r = new double[] { 2 * a * a - 1, 2 * a * b, 0, 0, 2 * a * b, 2 * b * b - 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
            var mm = new Matrix3d(r);
            var moved = mm.Transform(p);
            return Displacement(p - moved) * mm;
        }
        public static Matrix3d AlignCoordinateSystem(Point3d fromOrigin, Vector3d fromX, Vector3d fromY, Vector3d fromZ, Point3d toOrigin, Vector3d toX, Vector3d toY, Vector3d toZ)
        {
            var from = new Matrix3d(new double[] { fromX.X, fromY.X, fromZ.X, fromOrigin.X, fromX.Y, fromY.Y, fromZ.Y, fromOrigin.Y, fromX.Z, fromY.Z, fromZ.Z, fromOrigin.Z, 0, 0, 0, 1 });
            var to = new Matrix3d(new double[] { toX.X, toY.X, toZ.X, toOrigin.X, toX.Y, toY.Y, toZ.Y, toOrigin.Y, toX.Z, toY.Z, toZ.Z, toOrigin.Z, 0, 0, 0, 1 });
            return to * from.Inverse();
        }
        public static Matrix3d operator *(Matrix3d a, Matrix3d b)
        {
            var x = a.M; var y = b.M; var r = new double[16];
            for (int i = 0; i < 4; i++) for (int j = 0; j < 4; j++) { double s = 0; for (int k = 0; k < 4; k++) s += x[i * 4 + k] * y[k * 4 + j]; r[i * 4 + j] = s; }
            return new Matrix3d(r);
        }
        public Matrix3d PreMultiplyBy(Matrix3d left) => left * this;
        public Matrix3d PostMultiplyBy(Matrix3d right) => this * right;
        public Point3d Transform(Point3d p) { var x = M; return new Point3d(x[0] * p.X + x[1] * p.Y + x[2] * p.Z + x[3], x[4] * p.X + x[5] * p.Y + x[6] * p.Z + x[7], x[8] * p.X + x[9] * p.Y + x[10] * p.Z + x[11]); }
        public Vector3d Transform(Vector3d p) { var x = M; return new Vector3d(x[0] * p.X + x[1] * p.Y + x[2] * p.Z, x[4] * p.X + x[5] * p.Y + x[6] * p.Z, x[8] * p.X + x[9] * p.Y + x[10] * p.Z); }
        public Vector3d Translation => new Vector3d(M[3], M[7], M[11]);
        public Matrix3d Inverse()
        {
            // general 4x4 inverse by Gauss-Jordan elimination
            var a = (double[])M.Clone(); var inv = Identity.M;
            for (int c = 0; c < 4; c++)
            {
                int piv = c; for (int r = c + 1; r < 4; r++) if (Math.Abs(a[r * 4 + c]) > Math.Abs(a[piv * 4 + c])) piv = r;
                if (Math.Abs(a[piv * 4 + c]) < 1e-300) throw new InvalidOperationException("matrix is singular");
                for (int k = 0; k < 4; k++) { (a[c * 4 + k], a[piv * 4 + k]) = (a[piv * 4 + k], a[c * 4 + k]); (inv[c * 4 + k], inv[piv * 4 + k]) = (inv[piv * 4 + k], inv[c * 4 + k]); }
                var d = a[c * 4 + c];
                for (int k = 0; k < 4; k++) { a[c * 4 + k] /= d; inv[c * 4 + k] /= d; }
                for (int r = 0; r < 4; r++) if (r != c) { var f = a[r * 4 + c]; for (int k = 0; k < 4; k++) { a[r * 4 + k] -= f * a[c * 4 + k]; inv[r * 4 + k] -= f * inv[c * 4 + k]; } }
            }
            return new Matrix3d(inv);
        }
        public CoordinateSystem3d CoordinateSystem3d => new CoordinateSystem3d(Transform(Point3d.Origin), Transform(Vector3d.XAxis), Transform(Vector3d.YAxis));
        public double[] ToArray() => (double[])M.Clone();
    }

    public partial struct CoordinateSystem3d
    {
        public CoordinateSystem3d(Point3d origin, Vector3d xAxis, Vector3d yAxis) { Origin = origin; Xaxis = xAxis; Yaxis = yAxis; }
        public Point3d Origin { get; }
        public Vector3d Xaxis { get; }
        public Vector3d Yaxis { get; }
        public Vector3d Zaxis => Xaxis.CrossProduct(Yaxis);
    }

    public partial class Plane
    {
        public Plane() : this(Point3d.Origin, Vector3d.ZAxis) { }
        public Plane(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }
        public Point3d PointOnPlane { get; }
        public Vector3d Normal { get; }
    }

    public partial class Point3dCollection : Autodesk.AutoCAD.Runtime.DisposableWrapper, IEnumerable
    {
        private readonly List<Point3d> items = new List<Point3d>();
        public Point3dCollection() { }
        public Point3dCollection(Point3d[] points) { items.AddRange(points); }
        public int Count => items.Count;
        public Point3d this[int i] { get => items[i]; set => items[i] = value; }
        public int Add(Point3d p) { items.Add(p); return items.Count - 1; }
        public void Insert(int index, Point3d p) => items.Insert(index, p);
        public void RemoveAt(int index) => items.RemoveAt(index);
        public void Clear() => items.Clear();
        public bool Contains(Point3d p) => items.Contains(p);
        public int IndexOf(Point3d p) => items.IndexOf(p);
        public void CopyTo(Point3d[] array, int index) => items.CopyTo(array, index);
        /// <summary>Enumerates the points as objects, as the host's collection does.</summary>
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public partial class Point2dCollection : IEnumerable<Point2d>
    {
        private readonly List<Point2d> items = new List<Point2d>();
        public int Count => items.Count;
        public Point2d this[int i] { get => items[i]; set => items[i] = value; }
        public int Add(Point2d p) { items.Add(p); return items.Count - 1; }
        public IEnumerator<Point2d> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public partial class Line3d
    {
        public Line3d(Point3d a, Point3d b) { StartPoint = a; EndPoint = b; }
        public Point3d StartPoint { get; }
        public Point3d EndPoint { get; }
    }

    public partial class LineSegment3d
    {
        public LineSegment3d(Point3d start, Point3d end) { StartPoint = start; EndPoint = end; }
        public Point3d StartPoint { get; }
        public Point3d EndPoint { get; }
        public double Length => StartPoint.DistanceTo(EndPoint);
        public Point3d MidPoint => StartPoint + (EndPoint - StartPoint) * 0.5;
        public Vector3d Direction => (EndPoint - StartPoint).GetNormal();
    }

    public partial class CircularArc2d
    {
        /// <summary>The arc through three points.</summary>
        public CircularArc2d(Point2d start, Point2d mid, Point2d end)
        {
            double ax = start.X, ay = start.Y, bx = mid.X, by = mid.Y, cx = end.X, cy = end.Y;
            double d = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by));
            if (Math.Abs(d) < 1e-12) throw new ArgumentException("the three points are collinear");
            double ux = ((ax * ax + ay * ay) * (by - cy) + (bx * bx + by * by) * (cy - ay) + (cx * cx + cy * cy) * (ay - by)) / d;
            double uy = ((ax * ax + ay * ay) * (cx - bx) + (bx * bx + by * by) * (ax - cx) + (cx * cx + cy * cy) * (bx - ax)) / d;
            Center = new Point2d(ux, uy);
            Radius = Center.GetDistanceTo(start);
            IsClockWise = d < 0;
            StartPoint = start; EndPoint = end;
            double a0 = Math.Atan2(ay - uy, ax - ux), a1 = Math.Atan2(cy - uy, cx - ux);
            // angles are kept counter-clockwise from start to end in the arc's own sense
            if (IsClockWise) (a0, a1) = (a1, a0);
            if (a1 < a0) a1 += 2 * Math.PI;
            StartAngle = a0; EndAngle = a1;
            ReferenceVector = new Vector2d(1, 0);
        }
        public Point2d Center { get; }
        public double Radius { get; }
        public bool IsClockWise { get; }
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public double StartAngle { get; }
        public double EndAngle { get; }
        public Vector2d ReferenceVector { get; }
        /// <summary>Parameter of a point: its angle measured in the arc's direction from the start point.</summary>
        public double GetParameterOf(Point2d p)
        {
            double a = Math.Atan2(p.Y - Center.Y, p.X - Center.X), s = Math.Atan2(StartPoint.Y - Center.Y, StartPoint.X - Center.X);
            double t = IsClockWise ? s - a : a - s;
            while (t < 0) t += 2 * Math.PI;
            return t;
        }
        public double GetLength(double fromParam, double toParam) => Math.Abs(toParam - fromParam) * Radius;
    }
}
