// Host stand-in: drawing entities (lines, polylines, text, points, blocks and attributes) with their plain geometry.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class Entity : DBObject
    {
        public string Layer { get; set; } = "";
        public ObjectId LayerId
        {
            get => Database?.Live<LayerTableRecord>().Where(l => string.Equals(l.Name, Layer, StringComparison.OrdinalIgnoreCase)).Select(l => l.ObjectId).FirstOrDefault() ?? ObjectId.Null;
            set => Layer = ((LayerTableRecord)value.Target).Name;
        }
        public Colors.Color Color { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256);
        public int ColorIndex { get => Color.ColorIndex; set => Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, (short)value); }
        public string Linetype { get; set; } = "ByLayer";
        public double LinetypeScale { get; set; } = 1;
        public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;
        public bool Visible { get; set; } = true;
        public ObjectId BlockId => OwnerId;
        public string BlockName => (OwnerId.Target as BlockTableRecord)?.Name ?? "";
        /// <summary>Layer, colour and line type from the database's current settings.</summary>
        public void SetDatabaseDefaults() => SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
        /// <summary>
        /// Only the layer is taken from the database's current layer in this stub; AutoCAD's
        /// SetDatabaseDefaults also applies the database's current colour, linetype, linetype
        /// scale, lineweight and other defaults.
        /// </summary>
        public void SetDatabaseDefaults(Database db)
        {
            if (db != null && db.Clayer.Target is LayerTableRecord l) Layer = l.Name;
        }
        protected internal override void OnAdded()
        {
            if (string.IsNullOrEmpty(Layer)) SetDatabaseDefaults(Database);
        }
        public virtual Extents3d GeometricExtents => Extents3d.Of(Points());
        /// <summary>The defining points of the entity, for extents and transformation.</summary>
        protected virtual IEnumerable<Point3d> Points() => Enumerable.Empty<Point3d>();
        /// <summary>
        /// Does nothing in this stub, so a subclass without its own override, such as
        /// PolylineVertex3d, stays unchanged; AutoCAD transforms the entity's geometry.
        /// </summary>
        public virtual void TransformBy(Matrix3d transform) { }
        /// <summary>
        /// Highlight, Unhighlight and Draw are empty here, where AutoCAD changes or redraws the
        /// entity's display in the editor.
        /// </summary>
        public void Highlight() { }
        public void Unhighlight() { }
        public void Draw() { }
        /// <summary>Adds the simpler entities this one is made of (not added to the drawing) to the collection.</summary>
        public void Explode(Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbObjsCol) => ExplodeTo(dbObjsCol);
        /// <summary>
        /// Any entity type without an override throws here, where AutoCAD's Explode fills the
        /// collection with the simpler entities.
        /// </summary>
        internal virtual void ExplodeTo(DBObjectCollection result) => throw new NotImplementedException("exploding a " + GetType().Name);
    }

    public enum LineWeight { ByLayer = -1, ByBlock = -2, ByLineWeightDefault = -3, LineWeight000 = 0 }

    /// <summary>A curve: a path that can be measured by distance and parameter.</summary>
    public abstract partial class Curve : Entity
    {
        public virtual Point3d StartPoint { get => GetPointAtParameter(StartParam); set { } }
        public virtual Point3d EndPoint { get => GetPointAtParameter(EndParam); set { } }
        public virtual double StartParam => 0;
        public virtual double EndParam => 1;
        public virtual bool Closed { get; set; }
        public double Length => GetDistanceAtParameter(EndParam);
        public abstract Point3d GetPointAtParameter(double param);
        public abstract double GetDistanceAtParameter(double param);
        public abstract double GetParameterAtDistance(double dist);
        public Point3d GetPointAtDist(double dist) => GetPointAtParameter(GetParameterAtDistance(dist));
        public double GetDistAtPoint(Point3d p) => GetDistanceAtParameter(GetParameterAtPoint(p));
        /// <summary>Parameter of the closest point of the curve to p (sampled, then refined).</summary>
        public virtual double GetParameterAtPoint(Point3d p) => ClosestParameter(p, new Vector3d(0, 0, 0));
        /// <summary>As GetParameterAtPoint; with a direction, distances are measured across it (the curve seen
        /// projected along it onto the plane through p).</summary>
        private double ClosestParameter(Point3d p, Vector3d direction)
        {
            var u = direction.GetNormal();
            Func<double, double> across = t => { var v = GetPointAtParameter(t) - p; return (v - u * v.DotProduct(u)).Length; };
            int n = 400; double best = StartParam, bd = double.MaxValue;
            for (int i = 0; i <= n; i++) { var t = StartParam + (EndParam - StartParam) * i / n; var d = across(t); if (d < bd) { bd = d; best = t; } }
            double step = (EndParam - StartParam) / n;
            for (int k = 0; k < 40; k++)
            {
                step /= 2;
                foreach (var t in new[] { best - step, best + step })
                {
                    if (t < StartParam || t > EndParam) continue;
                    var d = across(t); if (d < bd) { bd = d; best = t; }
                }
            }
            return best;
        }
        /// <summary>
        /// The extend argument is ignored here, so the result always lies within the curve's own
        /// range; AutoCAD extends the curve when it is true.
        /// </summary>
        public Point3d GetClosestPointTo(Point3d p, bool extend) => GetPointAtParameter(GetParameterAtPoint(p));
        public Point3d GetClosestPointTo(Point3d p, Vector3d direction, bool extend) => GetPointAtParameter(ClosestParameter(p, direction));
        public Vector3d GetFirstDerivative(double param)
        {
            double h = Math.Max(1e-7, (EndParam - StartParam) * 1e-7);
            double a = Math.Max(StartParam, param - h), b = Math.Min(EndParam, param + h);
            return (GetPointAtParameter(b) - GetPointAtParameter(a)) / (b - a);
        }
        public Vector3d GetFirstDerivative(Point3d p) => GetFirstDerivative(GetParameterAtPoint(p));
        public Vector3d GetSecondDerivative(Point3d p)
        {
            double t = GetParameterAtPoint(p), h = Math.Max(1e-5, (EndParam - StartParam) * 1e-5);
            return (GetFirstDerivative(Math.Min(EndParam, t + h)) - GetFirstDerivative(Math.Max(StartParam, t - h))) / (2 * h);
        }
        protected override IEnumerable<Point3d> Points() { for (int i = 0; i <= 64; i++) yield return GetPointAtParameter(StartParam + (EndParam - StartParam) * i / 64); }
    }

    public partial class Line : Curve
    {
        public Line() { }
        public Line(Point3d start, Point3d end) { Start = start; End = end; }
        public Point3d Start { get; set; }
        public Point3d End { get; set; }
        public override Point3d StartPoint { get => Start; set => Start = value; }
        public override Point3d EndPoint { get => End; set => End = value; }
        public double Angle { get { var a = Math.Atan2(End.Y - Start.Y, End.X - Start.X); return a < 0 ? a + 2 * Math.PI : a; } }
        public Vector3d Delta => End - Start;
        public override double EndParam => Start.DistanceTo(End);
        public override Point3d GetPointAtParameter(double t) { var l = EndParam; return l == 0 ? Start : Start + (End - Start) * (t / l); }
        public override double GetDistanceAtParameter(double t) => t;
        public override double GetParameterAtDistance(double d) => d;
        public override double GetParameterAtPoint(Point3d p)
        {
            var d = End - Start; var l2 = d.DotProduct(d);
            if (l2 == 0) return 0;
            return Math.Max(0, Math.Min(1, (p - Start).DotProduct(d) / l2)) * Math.Sqrt(l2);
        }
        public override void TransformBy(Matrix3d m) { Start = m.Transform(Start); End = m.Transform(End); }
    }

    public partial class Circle : Curve
    {
        public Circle() { }
        /// <summary>
        /// The normal argument is dropped, so the circle always lies parallel to the XY plane,
        /// where AutoCAD keeps it as the circle's Normal.
        /// </summary>
        public Circle(Point3d center, Vector3d normal, double radius) { Center = center; Radius = radius; }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public double Area => Math.PI * Radius * Radius;
        public override double EndParam => 2 * Math.PI;
        public override bool Closed { get => true; set { } }
        public override Point3d GetPointAtParameter(double t) => new Point3d(Center.X + Radius * Math.Cos(t), Center.Y + Radius * Math.Sin(t), Center.Z);
        public override double GetDistanceAtParameter(double t) => t * Radius;
        public override double GetParameterAtDistance(double d) => d / Radius;
        /// <summary>
        /// Only the centre moves in this stub, so a scaling transform keeps the radius, where
        /// AutoCAD scales it.
        /// </summary>
        public override void TransformBy(Matrix3d m) { Center = m.Transform(Center); }
    }

    public partial class Arc : Curve
    {
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle) { Center = center; Radius = radius; StartAngle = startAngle; EndAngle = endAngle; }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
        /// <summary>Counter-clockwise sweep from the start angle to the end angle.</summary>
        public double TotalAngle { get { var a = EndAngle - StartAngle; while (a < 0) a += 2 * Math.PI; while (a > 2 * Math.PI) a -= 2 * Math.PI; return a; } }
        public override double StartParam => StartAngle;
        public override double EndParam => StartAngle + TotalAngle;
        public override Point3d GetPointAtParameter(double t) => new Point3d(Center.X + Radius * Math.Cos(t), Center.Y + Radius * Math.Sin(t), Center.Z);
        public override double GetDistanceAtParameter(double t) => (t - StartAngle) * Radius;
        public override double GetParameterAtDistance(double d) => StartAngle + d / Radius;
        public override void TransformBy(Matrix3d m) { var s = m.Transform(StartPoint); var e = m.Transform(EndPoint); Center = m.Transform(Center); StartAngle = Math.Atan2(s.Y - Center.Y, s.X - Center.X); EndAngle = Math.Atan2(e.Y - Center.Y, e.X - Center.X); }
    }

    /// <summary>A lightweight polyline: 2D vertices with bulges at one elevation; a parameter per segment.</summary>
    [RXName("AcDbPolyline", "LWPOLYLINE")]
    public partial class Polyline : Curve
    {
        public Polyline() { }
        public Polyline(int vertices) { }
        [Persisted] internal List<Point2d> Vertices { get; set; } = new List<Point2d>();
        [Persisted] internal List<double> Bulges { get; set; } = new List<double>();
        public double Elevation { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double ConstantWidth { get; set; }
        public int NumberOfVertices => Vertices.Count;
        public override bool Closed { get; set; }
        /// <summary>
        /// Both width arguments are ignored here, unlike AutoCAD, which stores a start and end
        /// width for each vertex.
        /// </summary>
        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth) { Vertices.Insert(index, pt); Bulges.Insert(index, bulge); }
        public void RemoveVertexAt(int index) { Vertices.RemoveAt(index); Bulges.RemoveAt(index); }
        public Point2d GetPoint2dAt(int i) => Vertices[i];
        public Point3d GetPoint3dAt(int i) => new Point3d(Vertices[i].X, Vertices[i].Y, Elevation);
        public void SetPointAt(int i, Point2d p) => Vertices[i] = p;
        public double GetBulgeAt(int i) => Bulges[i];
        public void SetBulgeAt(int i, double b) => Bulges[i] = b;
        internal int Segments => Closed ? Vertices.Count : Math.Max(0, Vertices.Count - 1);
        public override double EndParam => Segments;
        private (Point2d a, Point2d b, double bulge) Seg(int i) => (Vertices[i], Vertices[(i + 1) % Vertices.Count], Bulges[i]);
        private static Point2d OnSeg(Point2d a, Point2d b, double bulge, double f)
        {
            if (f == 0) return a;
            if (f == 1) return b;
            if (Math.Abs(bulge) < 1e-12) return new Point2d(a.X + (b.X - a.X) * f, a.Y + (b.Y - a.Y) * f);
            double chord = a.GetDistanceTo(b), theta = 4 * Math.Atan(bulge), r = chord / (2 * Math.Sin(theta / 2));
            double mx = (a.X + b.X) / 2, my = (a.Y + b.Y) / 2, ux = (b.X - a.X) / chord, uy = (b.Y - a.Y) / chord;
            double h = r * Math.Cos(theta / 2);
            double cx = mx - uy * h, cy = my + ux * h;
            double a0 = Math.Atan2(a.Y - cy, a.X - cx);
            double ang = a0 + theta * f;
            return new Point2d(cx + Math.Abs(r) * Math.Cos(ang) * Math.Sign(r), cy + Math.Abs(r) * Math.Sin(ang) * Math.Sign(r));
        }
        private static double SegLength(Point2d a, Point2d b, double bulge)
        {
            double chord = a.GetDistanceTo(b);
            if (Math.Abs(bulge) < 1e-12 || chord == 0) return chord;
            double theta = 4 * Math.Atan(bulge);
            return Math.Abs(chord / (2 * Math.Sin(theta / 2)) * theta);
        }
        public override Point3d GetPointAtParameter(double t)
        {
            if (Vertices.Count == 0) return Point3d.Origin;
            if (Segments == 0) return GetPoint3dAt(0);
            int i = Math.Min((int)Math.Floor(t), Segments - 1); i = Math.Max(0, i);
            var (a, b, bu) = Seg(i);
            var p = OnSeg(a, b, bu, t - i);
            return new Point3d(p.X, p.Y, Elevation);
        }
        public override double GetDistanceAtParameter(double t)
        {
            double d = 0;
            for (int i = 0; i < Segments && i < t; i++) { var (a, b, bu) = Seg(i); d += SegLength(a, b, bu) * Math.Min(1, t - i); }
            return d;
        }
        public override double GetParameterAtDistance(double dist)
        {
            double d = 0;
            for (int i = 0; i < Segments; i++)
            {
                var (a, b, bu) = Seg(i); var l = SegLength(a, b, bu);
                if (d + l >= dist) return l == 0 ? i : i + (dist - d) / l;
                d += l;
            }
            return Segments;
        }
        /// <summary>Area enclosed by the vertices (shoelace), with the arc segments' caps.</summary>
        public double Area
        {
            get
            {
                double s = 0; int n = Vertices.Count;
                for (int i = 0; i < n; i++) { var a = Vertices[i]; var b = Vertices[(i + 1) % n]; s += a.X * b.Y - b.X * a.Y; }
                double caps = 0;
                for (int i = 0; i < Segments; i++)
                {
                    var (a, b, bu) = Seg(i); if (Math.Abs(bu) < 1e-12) continue;
                    double chord = a.GetDistanceTo(b), theta = 4 * Math.Atan(bu), r = chord / (2 * Math.Sin(theta / 2));
                    caps += 0.5 * r * r * (theta - Math.Sin(theta));
                }
                return Math.Abs(s / 2 + caps * Math.Sign(s == 0 ? 1 : s));
            }
        }
        public override void TransformBy(Matrix3d m)
        {
            for (int i = 0; i < Vertices.Count; i++) { var p = m.Transform(new Point3d(Vertices[i].X, Vertices[i].Y, Elevation)); Vertices[i] = new Point2d(p.X, p.Y); }
            Elevation = m.Transform(new Point3d(0, 0, Elevation)).Z;
        }
            /// <summary>
            /// Throws here, where AutoCAD converts the given Polyline2d into this polyline.
            /// </summary>
            public void ConvertFrom(Autodesk.AutoCAD.DatabaseServices.Polyline2d ply2D, bool arg1) { throw new NotImplementedException(); }
    }

    public enum Poly3dType { SimplePoly = 0, QuadSplinePoly = 1, CubicSplinePoly = 2 }

    /// <summary>A 3D polyline; its vertices are PolylineVertex3d objects it owns, in handle order.</summary>
    [RXName("AcDb3dPolyline", "POLYLINE")]
    public partial class Polyline3d : Curve, IEnumerable<ObjectId>
    {
        private List<Point3d> pending = new List<Point3d>();
        public Polyline3d() { }
        public Polyline3d(Poly3dType type, Point3dCollection vertices, bool closed)
        {
            PolyType = type; Closed = closed;
            pending = vertices.Cast<Point3d>().ToList();
        }
        public Poly3dType PolyType { get; set; }
        public override bool Closed { get; set; }
        protected internal override void OnAdded()
        {
            base.OnAdded();
            foreach (var p in pending) Database.AddObject(new PolylineVertex3d(p), ObjectId);
            pending.Clear();
        }
        private List<PolylineVertex3d> Vertices => IsNewObject ? pending.Select(p => new PolylineVertex3d(p)).ToList() : Database.OwnedBy(ObjectId).OfType<PolylineVertex3d>().ToList();
        public ObjectId AppendVertex(PolylineVertex3d v) => Database.AddObject(v, ObjectId);
        /// <summary>Inserts a vertex after the vertex with the given id (at the start for Null).</summary>
        public ObjectId InsertVertexAt(ObjectId indexVertexId, PolylineVertex3d v)
        {
            var list = Vertices;
            int at = indexVertexId.IsNull ? 0 : list.FindIndex(x => x.ObjectId == indexVertexId) + 1;
            var id = Database.AddObject(v, ObjectId);
            // keep vertex order by handle: move the later vertices after the new one
            foreach (var later in list.Skip(at)) { var pos = later.Position; later.Erase(); Database.AddObject(new PolylineVertex3d(pos), ObjectId); }
            return id;
        }
        public IEnumerator<ObjectId> GetEnumerator() => Vertices.Select(v => v.ObjectId).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        internal List<Point3d> Pts => Vertices.Select(v => v.Position).ToList();
        internal int Segments => Closed ? Pts.Count : Math.Max(0, Pts.Count - 1);
        public override double EndParam => Segments;
        public override Point3d GetPointAtParameter(double t)
        {
            var p = Pts; if (p.Count == 0) return Point3d.Origin; if (Segments == 0) return p[0];
            int i = Math.Max(0, Math.Min((int)Math.Floor(t), Segments - 1));
            var a = p[i]; var b = p[(i + 1) % p.Count];
            return a + (b - a) * (t - i);
        }
        public override double GetDistanceAtParameter(double t)
        {
            var p = Pts; double d = 0;
            for (int i = 0; i < Segments && i < t; i++) d += p[i].DistanceTo(p[(i + 1) % p.Count]) * Math.Min(1, t - i);
            return d;
        }
        public override double GetParameterAtDistance(double dist)
        {
            var p = Pts; double d = 0;
            for (int i = 0; i < Segments; i++) { var l = p[i].DistanceTo(p[(i + 1) % p.Count]); if (d + l >= dist) return l == 0 ? i : i + (dist - d) / l; d += l; }
            return Segments;
        }
        public override void TransformBy(Matrix3d m) { foreach (var v in Vertices) v.Position = m.Transform(v.Position); }
    }

    [OwnedBy(typeof(Polyline3d))]
    public partial class PolylineVertex3d : Entity
    {
        public PolylineVertex3d() { }
        public PolylineVertex3d(Point3d position) { Position = position; }
        public Point3d Position { get; set; }
        protected override IEnumerable<Point3d> Points() { yield return Position; }
    }

    [RXName("AcDbPoint", "POINT")]
    public partial class DBPoint : Entity
    {
        public DBPoint() { }
        public DBPoint(Point3d position) { Position = position; }
        public Point3d Position { get; set; }
        protected override IEnumerable<Point3d> Points() { yield return Position; }
        public override void TransformBy(Matrix3d m) { Position = m.Transform(Position); }
    }

    public enum TextHorizontalMode { TextLeft = 0, TextCenter = 1, TextRight = 2, TextAlign = 3, TextMid = 4, TextFit = 5 }
    public enum TextVerticalMode { TextBase = 0, TextBottom = 1, TextVerticalMid = 2, TextTop = 3 }
    public enum AttachmentPoint { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9, BaseLeft = 10, BaseCenter = 11, BaseRight = 12, BaseAlign = 13, BottomAlign = 14, MiddleAlign = 15, TopAlign = 16, BaseFit = 17, BottomFit = 18, MiddleFit = 19, TopFit = 20, BaseMid = 21, BottomMid = 22, MiddleMid = 23, TopMid = 24 }

    [RXName("AcDbText", "TEXT")]
    public partial class DBText : Entity
    {
        public string TextString { get; set; } = "";
        public Point3d Position { get; set; }
        public Point3d AlignmentPoint { get; set; }
        public double Height { get; set; } = 2.5;
        public double Rotation { get; set; }
        public double WidthFactor { get; set; } = 1;
        public ObjectId TextStyleId { get; set; }
        public TextHorizontalMode HorizontalMode { get; set; }
        public TextVerticalMode VerticalMode { get; set; }
        public AttachmentPoint Justify { get; set; } = AttachmentPoint.BaseLeft;
        protected override IEnumerable<Point3d> Points() { yield return Position; }
        /// <summary>
        /// Only the two points move; Height, Rotation and WidthFactor stay as they are, where
        /// AutoCAD adjusts them for rotation and scaling.
        /// </summary>
        public override void TransformBy(Matrix3d m) { Position = m.Transform(Position); AlignmentPoint = m.Transform(AlignmentPoint); }
            public object Annotative { get; set; }
    }

    [RXName("AcDbMText", "MTEXT")]
    public partial class MText : Entity
    {
        public string Contents { get; set; } = "";
        /// <summary>The contents without formatting codes.</summary>
        public string Text => System.Text.RegularExpressions.Regex.Replace(Contents ?? "", @"\\P", "\n").Replace("{", "").Replace("}", "");
        public Point3d Location { get; set; }
        public double TextHeight { get; set; } = 2.5;
        public double Width { get; set; }
        public double Rotation { get; set; }
        public ObjectId TextStyleId { get; set; }
        public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
        /// <summary>Width of the longest line, at 0.6 of the height per character.</summary>
        public double ActualWidth => Text.Split('\n').Max(l => l.Length) * TextHeight * 0.6;
        public double ActualHeight => Text.Split('\n').Length * TextHeight * 1.667;
        protected override IEnumerable<Point3d> Points() { yield return Location; }
        public override void TransformBy(Matrix3d m) { Location = m.Transform(Location); }
    }

    /// <summary>An insert of a block definition; its attributes are AttributeReference objects it owns.</summary>
    [RXName("AcDbBlockReference", "INSERT")]
    public partial class BlockReference : Entity
    {
        public BlockReference() { }
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; BlockTableRecord = blockTableRecord; }
        public Point3d Position { get; set; }
        public ObjectId BlockTableRecord { get; set; }
        public double Rotation { get; set; }
        public Scale3d ScaleFactors { get; set; } = new Scale3d(1);
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public string Name => (BlockTableRecord.Target as BlockTableRecord)?.Name ?? "";
        /// <summary>
        /// Normal is left out of this matrix, where AutoCAD's block transform also includes the
        /// insert's normal.
        /// </summary>
        public Matrix3d BlockTransform => Matrix3d.Displacement(Position - Point3d.Origin) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * ScaleMatrix;
        private Matrix3d ScaleMatrix => Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis * ScaleFactors.X, Vector3d.YAxis * ScaleFactors.Y, Vector3d.ZAxis * ScaleFactors.Z);
        public AttributeCollection AttributeCollection => new AttributeCollection(this);
        protected override IEnumerable<Point3d> Points() { yield return Position; }
        public override void TransformBy(Matrix3d m)
        {
            var x = m.Transform(Position + new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0));
            Position = m.Transform(Position);
            Rotation = Math.Atan2(x.Y - Position.Y, x.X - Position.X);
            foreach (var a in Database?.OwnedBy(ObjectId).OfType<AttributeReference>() ?? Enumerable.Empty<AttributeReference>()) a.TransformBy(m);
        }
            public object Hyperlinks { get; set; }
    }

    public partial class AttributeCollection : IEnumerable<ObjectId>
    {
        private readonly BlockReference owner;
        internal AttributeCollection(BlockReference r) { owner = r; }
        private List<ObjectId> Ids => owner.IsNewObject ? new List<ObjectId>() : owner.Database.OwnedBy(owner.ObjectId).OfType<AttributeReference>().Select(a => a.ObjectId).ToList();
        public int Count => Ids.Count;
        public ObjectId this[int i] => Ids[i];
        public ObjectId AppendAttribute(AttributeReference a) => owner.Database.AddObject(a, owner.ObjectId);
        public IEnumerator<ObjectId> GetEnumerator() => Ids.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    [RXName("AcDbAttributeDefinition", "ATTDEF")]
    public partial class AttributeDefinition : DBText
    {
        public string Tag { get; set; } = "";
        public string Prompt { get; set; } = "";
        public bool Constant { get; set; }
        public bool Invisible { get; set; }
    }

    [RXName("AcDbAttribute", "ATTRIB"), OwnedBy(typeof(BlockReference))]
    public partial class AttributeReference : DBText
    {
        public string Tag { get; set; } = "";
        public bool Invisible { get; set; }
        /// <summary>Takes tag, text, style and the definition's position placed by the block transform.</summary>
        public void SetAttributeFromBlock(AttributeDefinition definition, Matrix3d blockTransform)
        {
            Tag = definition.Tag; TextString = definition.TextString; Height = definition.Height; TextStyleId = definition.TextStyleId;
            Invisible = definition.Invisible; Layer = definition.Layer;
            Position = blockTransform.Transform(definition.Position);
            AlignmentPoint = blockTransform.Transform(definition.AlignmentPoint);
        }
        /// <summary>The name of the text style (TextStyleId); Standard when none is set.</summary>
        public string TextStyleName => (TextStyleId.IsNull ? null : (TextStyleId.Target as TextStyleTableRecord)?.Name) ?? "Standard";
    }
}
