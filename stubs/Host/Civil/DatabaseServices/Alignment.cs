// Host stand-in: Autodesk.Civil.DatabaseServices.Alignment, part of the civil add-on: a horizontal alignment made of
// lines and arcs (AlignmentLine, AlignmentArc objects it owns, in handle order), stationed from StartingStation.
// The COM face (AeccAlignment, its Entities, Profiles and ProfileViews) is the same object.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbAlignment", "AECC_ALIGNMENT")]
    public partial class Alignment : Entity, AeccAlignment
    {
        public string Name { get; set; } = "";
        public string Description { get; set; }
        public double StartingStation { get; set; }
        /// <summary>The site the alignment belongs to; Null for a siteless alignment.</summary>
        public ObjectId SiteId { get; set; }
        public bool IsReferenceObject { get; set; }
        /// <summary>Stand-in only: the name of the label set the alignment was made with.</summary>
        public string LabelSetName { get; set; }

        /// <summary>The lines and arcs, in order along the alignment.</summary>
        internal List<AlignmentSegment> Segments => IsNewObject ? new List<AlignmentSegment>() : Database.OwnedBy(ObjectId).OfType<AlignmentSegment>().ToList();
        public double Length => Segments.Sum(s => s.Length);
        public double EndingStation => StartingStation + Length;

        /// <summary>Station and offset (positive to the right) of a point; fails when it lies beside no segment.</summary>
        public void StationOffset(double easting, double northing, ref double station, ref double offset)
        {
            var p = new Point2d(easting, northing);
            double best = double.MaxValue, sta = 0, off = 0, along = StartingStation;
            foreach (var s in Segments)
            {
                if (s.Project(p, out var d, out var o) && Math.Abs(o) < best) { best = Math.Abs(o); sta = along + d; off = o; }
                along += s.Length;
            }
            if (best == double.MaxValue) throw new ArgumentException("the point is beyond the alignment's ends");
            station = sta; offset = off;
        }

        /// <summary>The point at a station and offset (positive to the right); a station off the alignment fails.</summary>
        public void PointLocation(double station, double offset, ref double easting, ref double northing)
        {
            var p = PointAt(station, offset);
            easting = p.X; northing = p.Y;
        }

        internal Point2d PointAt(double station, double offset)
        {
            const double tol = 1e-8;
            if (station < StartingStation - tol || station > EndingStation + tol) throw new ArgumentException("station " + station + " is off the alignment");
            double along = StartingStation;
            var segs = Segments;
            foreach (var s in segs)
            {
                if (station <= along + s.Length + tol || s == segs.Last()) return s.PointAt(Math.Max(0, Math.Min(s.Length, station - along)), offset);
                along += s.Length;
            }
            throw new ArgumentException("the alignment has no geometry");
        }

        /// <summary>A station as text with a plus after the hundreds, e.g. 1234.5 gives "12+34.50".</summary>
        public string GetStationStringWithEquations(double station)
        {
            var neg = station < 0; var a = Math.Round(Math.Abs(station), 2);
            var s = Math.Floor(a / 100).ToString("0") + "+" + (a % 100).ToString("00.00", System.Globalization.CultureInfo.InvariantCulture);
            return neg ? "-" + s : s;
        }

        public ObjectIdCollection GetProfileIds() => new ObjectIdCollection(ProfilesOf().Select(p => p.ObjectId).ToArray());
        public ObjectIdCollection GetProfileViewIds() => new ObjectIdCollection(ViewsOf().Select(p => p.ObjectId).ToArray());
        internal List<Profile> ProfilesOf() => Database.Live<Profile>().Where(p => p.AlignmentId == ObjectId).ToList();
        internal List<ProfileView> ViewsOf() => Database.Live<ProfileView>().Where(p => p.AlignmentId == ObjectId).ToList();
        /// <summary>The critical stations of the superelevation, in station order.</summary>
        public IEnumerable<SuperelevationCriticalStation> SuperelevationCriticalStations => Database.OwnedBy(ObjectId).OfType<SuperelevationCriticalStation>().OrderBy(s => s.Station).ToList();

        /// <summary>Makes an alignment of the lines and arcs of a polyline in the named site (siteless for an empty name), with the named layer, style and label set.</summary>
        public static ObjectId Create(Autodesk.Civil.ApplicationServices.CivilDocument doc, PolylineOptions options, string name, string siteName, string layerName, string styleName, string labelSetName)
        {
            if (!(options.PlineId.GetObject(OpenMode.ForRead) is Polyline pl)) throw new ArgumentException("the entity is not a polyline");
            var site = string.IsNullOrEmpty(siteName) ? null : doc.Database.Live<Site>().FirstOrDefault(s => string.Equals(s.Name, siteName, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("there is no site " + siteName);
            var al = Add(doc.Database, site?.ObjectId ?? ObjectId.Null, name, layerName, styleName, labelSetName);
            for (int i = 0; i < pl.NumberOfVertices - 1 || (pl.Closed && i < pl.NumberOfVertices); i++)
            {
                var a = pl.GetPoint2dAt(i); var b = pl.GetPoint2dAt((i + 1) % pl.NumberOfVertices); var bulge = pl.GetBulgeAt(i);
                al.Append(Math.Abs(bulge) < 1e-12 ? (AlignmentSegment)new AlignmentLine(a, b) : AlignmentArc.FromBulge(a, b, bulge));
            }
            if (options.EraseExistingEntities) pl.UpgradeOpen();
            if (options.EraseExistingEntities) pl.Erase();
            return al.ObjectId;
        }

        /// <summary>A new alignment without geometry; the name must be new, the style, label set and layer must exist.</summary>
        internal static Alignment Add(Database db, ObjectId siteId, string name, string layerName, string styleName, string labelSetName)
        {
            if (string.IsNullOrEmpty(name) || db.Live<Alignment>().Any(a => string.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("the alignment name " + name + " is empty or taken");
            var style = Styles.StyleBase.Named<Styles.AlignmentStyle>(db, styleName) ?? throw new ArgumentException("there is no alignment style " + styleName);
            if (Styles.StyleBase.Named<Styles.AlignmentLabelSetStyle>(db, labelSetName) == null) throw new ArgumentException("there is no alignment label set " + labelSetName);
            if (!((LayerTable)db.LayerTableId.Target).Has(layerName)) throw new ArgumentException("there is no layer " + layerName);
            var al = new Alignment { Name = name, SiteId = siteId, StyleId = style.ObjectId, Layer = layerName, LabelSetName = labelSetName };
            var ms = (BlockTableRecord)db.ModelSpaceId.Target;
            al.ComWrite(() => ms.AppendEntity(al));
            return al;
        }

        internal AlignmentSegment Append(AlignmentSegment s) { Database.AddObject(s, ObjectId); return s; }

        // ---------- COM ----------
        private string Text(ObjectId id) => (id.Target as Styles.StyleBase)?.Name ?? "";
        double AeccAlignment.EndingStation => EndingStation;
        object AeccAlignment.Entities => new ComAlignmentEntities(this);
        string AeccAlignment.Handle => Handle.ToString();
        object AeccAlignment.Layer { get => Layer; set => ComWrite(() => Layer = Convert.ToString(value)); }
        string AeccAlignment.ObjectName => "AeccDbAlignment";
        object AeccAlignment.Profiles => new StandIn.ComProfiles(this);
        object AeccAlignment.ProfileViews => new StandIn.ComProfileViews(ViewsOf());
        object AeccAlignment.Style => StyleId.Target;
        string AeccAlignment.StyleName => Text(StyleId);
        void AeccAlignment.Highlight(bool on) { }
        /// <summary>Draws the alignment as a polyline (lines and arcs as bulges) in model space and gives it.</summary>
        Autodesk.AutoCAD.Interop.Common.AcadLWPolyline AeccAlignment.GetLwPolyline()
        {
            var pl = new Polyline { Layer = Layer };
            var segs = Segments; int i = 0;
            foreach (var s in segs) pl.AddVertexAt(i++, s.Start, s.Bulge, 0, 0);
            if (segs.Count > 0) pl.AddVertexAt(i, segs.Last().End, 0, 0, 0);
            ((BlockTableRecord)Database.ModelSpaceId.GetObject(OpenMode.ForWrite)).AppendEntity(pl);
            return pl;
        }
        void AeccAlignment.GetBoundingBox(ref object min, ref object max)
        {
            var e = Extents3d.Of(Segments.SelectMany(s => new[] { s.PointAt(0, 0), s.PointAt(s.Length / 2, 0), s.PointAt(s.Length, 0) }).Select(p => new Point3d(p.X, p.Y, 0)));
            min = ComPoint(e.MinPoint); max = ComPoint(e.MaxPoint);
        }
        /// <summary>The labels of the alignment (labels whose feature it is).</summary>
        AeccAlignmentLabels AeccAlignment.Labels() => new StandIn.ComAlignmentLabels(Database.Live<Label>().Where(l => l.FeatureId == ObjectId));
        protected override IEnumerable<Point3d> Points() => Segments.SelectMany(s => new[] { s.Start, s.End }).Select(p => new Point3d(p.X, p.Y, 0));
    }

    /// <summary>Stand-in only: one line or arc of an alignment; Bulge as a polyline's for its arc, 0 for a line.</summary>
    [OwnedBy(typeof(Alignment))]
    public abstract partial class AlignmentSegment : DBObject
    {
        public Point2d Start { get; set; }
        public Point2d End { get; set; }
        public abstract double Length { get; }
        internal abstract double Bulge { get; }
        /// <summary>The point at a distance along the segment and an offset to its right.</summary>
        internal abstract Point2d PointAt(double along, double offset);
        /// <summary>Distance along and offset (right positive) of a point beside the segment; false when it lies beyond its ends.</summary>
        internal abstract bool Project(Point2d p, out double along, out double offset);
        internal abstract Vector2d DirectionAt(double along);
        internal Alignment Owner => (Alignment)OwnerId.Target;
        internal int Id => (int)Handle.Value;
        internal double StationAtStart { get { double s = Owner.StartingStation; foreach (var x in Owner.Segments) { if (x == this) break; s += x.Length; } return s; } }
        /// <summary>COM: the kind of entity, and the ids of the entities before and after it (-1 for none).</summary>
        public abstract AeccAlignmentEntityType Type { get; }
        public int EntityBefore => Neighbour(-1);
        public int EntityAfter => Neighbour(1);
        internal int Neighbour(int step) { var l = Owner.Segments; var i = l.IndexOf(this) + step; return i >= 0 && i < l.Count ? l[i].Id : -1; }
        protected const double Tol = 1e-6;
    }

    public partial class AlignmentLine : AlignmentSegment, AeccAlignmentTangent
    {
        public AlignmentLine() { }
        public AlignmentLine(Point2d start, Point2d end) { Start = start; End = end; }
        public override double Length => Start.GetDistanceTo(End);
        internal override double Bulge => 0;
        public override AeccAlignmentEntityType Type => AeccAlignmentEntityType.aeccTangent;
        internal override Vector2d DirectionAt(double along) => (End - Start).GetNormal();
        internal override Point2d PointAt(double along, double offset)
        {
            var u = DirectionAt(0);
            return Start + u * along + new Vector2d(u.Y, -u.X) * offset;
        }
        internal override bool Project(Point2d p, out double along, out double offset)
        {
            var u = DirectionAt(0); var v = p - Start;
            along = v.DotProduct(u); offset = v.X * u.Y - v.Y * u.X;
            return along >= -Tol && along <= Length + Tol;
        }
        int AeccAlignmentTangent.Id => Id;
        double AeccAlignmentTangent.StartEasting => Start.X;
        double AeccAlignmentTangent.StartNorthing => Start.Y;
        double AeccAlignmentTangent.EndEasting => End.X;
        double AeccAlignmentTangent.EndNorthing => End.Y;
        double AeccAlignmentTangent.StartingStation => StationAtStart;
        double AeccAlignmentTangent.Length => Length;
    }

    /// <summary>An arc of an alignment, from Start to End about Center, clockwise or not.</summary>
    public partial class AlignmentArc : AlignmentSegment, AeccAlignmentArc
    {
        public Point2d Center { get; set; }
        public bool Clockwise { get; set; }
        public double Radius => Center.GetDistanceTo(Start);
        private double A0 => Math.Atan2(Start.Y - Center.Y, Start.X - Center.X);
        /// <summary>The swept angle, positive.</summary>
        private double Sweep
        {
            get
            {
                var a1 = Math.Atan2(End.Y - Center.Y, End.X - Center.X);
                var d = Clockwise ? A0 - a1 : a1 - A0;
                while (d <= 0) d += 2 * Math.PI;
                while (d > 2 * Math.PI) d -= 2 * Math.PI;
                return d;
            }
        }
        public override double Length => Radius * Sweep;
        public override AeccAlignmentEntityType Type => AeccAlignmentEntityType.aeccArc;
        internal override double Bulge => Math.Tan(Sweep / 4) * (Clockwise ? -1 : 1);
        private int Sign => Clockwise ? -1 : 1;
        internal override Point2d PointAt(double along, double offset)
        {
            var a = A0 + Sign * along / Radius;
            // the centre lies to the right of a clockwise arc, so an offset to the right shortens the radius
            var r = Radius + (Clockwise ? -offset : offset);
            return new Point2d(Center.X + r * Math.Cos(a), Center.Y + r * Math.Sin(a));
        }
        internal override Vector2d DirectionAt(double along)
        {
            var a = A0 + Sign * along / Radius;
            return new Vector2d(-Math.Sin(a), Math.Cos(a)) * Sign;
        }
        internal override bool Project(Point2d p, out double along, out double offset)
        {
            var d = p.GetDistanceTo(Center);
            var ang = (Math.Atan2(p.Y - Center.Y, p.X - Center.X) - A0) * Sign;
            while (ang < -Tol) ang += 2 * Math.PI;
            while (ang > 2 * Math.PI - Tol) ang -= 2 * Math.PI;
            along = ang * Radius;
            offset = Clockwise ? Radius - d : d - Radius;
            return along <= Length + Tol;
        }
        /// <summary>The arc between two points of a polyline segment with a bulge.</summary>
        internal static AlignmentArc FromBulge(Point2d a, Point2d b, double bulge)
        {
            double theta = 4 * Math.Atan(bulge), chord = a.GetDistanceTo(b), r = chord / (2 * Math.Sin(Math.Abs(theta) / 2));
            var m = new Point2d((a.X + b.X) / 2, (a.Y + b.Y) / 2); var u = (b - a).GetNormal();
            var h = r * Math.Cos(Math.Abs(theta) / 2) * Math.Sign(bulge);
            return new AlignmentArc { Start = a, End = b, Center = m + new Vector2d(-u.Y, u.X) * h, Clockwise = bulge < 0 };
        }
        /// <summary>The arc that leaves a point in a direction and ends at another point.</summary>
        internal static AlignmentArc Tangent(Point2d start, Vector2d direction, Point2d end)
        {
            var t = direction.GetNormal(); var n = new Vector2d(-t.Y, t.X); var c = end - start;
            var cn = c.DotProduct(n);
            if (Math.Abs(cn) < 1e-9) throw new ArgumentException("the end point lies on the tangent: no arc fits");
            var r = c.DotProduct(c) / (2 * cn);
            return new AlignmentArc { Start = start, End = end, Center = start + n * r, Clockwise = r < 0 };
        }
        int AeccAlignmentArc.Id => Id;
        double AeccAlignmentArc.StartEasting => Start.X;
        double AeccAlignmentArc.StartNorthing => Start.Y;
        double AeccAlignmentArc.EndEasting => End.X;
        double AeccAlignmentArc.EndNorthing => End.Y;
        double AeccAlignmentArc.Radius => Radius;
        bool AeccAlignmentArc.Clockwise => Clockwise;
        double AeccAlignmentArc.StartingStation => StationAtStart;
        double AeccAlignmentArc.Length => Length;
    }

    /// <summary>The COM entity collection of an alignment: its segments by id, first to last; new ones are added at the end.</summary>
    public sealed class ComAlignmentEntities : IEnumerable
    {
        private readonly Alignment al;
        internal ComAlignmentEntities(Alignment a) { al = a; }
        public int Count => al.Segments.Count;
        /// <summary>The id of the first entity; -1 when there is none.</summary>
        public int FirstEntity => al.Segments.FirstOrDefault()?.Id ?? -1;
        /// <summary>The id of the last entity; -1 when there is none.</summary>
        public int LastEntity => al.Segments.LastOrDefault()?.Id ?? -1;
        public object EntityAtId(int id) => al.Segments.FirstOrDefault(s => s.Id == id) ?? throw new ArgumentException("the alignment has no entity " + id);
        public object Item(int index) => al.Segments[index];
        public IEnumerator GetEnumerator() => al.Segments.GetEnumerator();
        private static Point2d P(double[] a) => new Point2d(a[0], a[1]);
        /// <summary>A line between two points.</summary>
        public AeccAlignmentTangent AddFixedLine1(double[] start, double[] end) => (AeccAlignmentTangent)Add(new AlignmentLine(P(start), P(end)));
        /// <summary>A line between two points, after an entity (which must exist).</summary>
        public AeccAlignmentTangent AddFixedLine3(int previous, double[] start, double[] end) { EntityAtId(previous); return AddFixedLine1(start, end); }
        /// <summary>An arc leaving the end of an entity along its direction and ending at a point.</summary>
        public AeccAlignmentArc AddFixedCurve8(int previous, double[] end)
        {
            var p = (AlignmentSegment)EntityAtId(previous);
            return (AeccAlignmentArc)Add(AlignmentArc.Tangent(p.End, p.DirectionAt(p.Length), P(end)));
        }
        private AlignmentSegment Add(AlignmentSegment s)
        {
            if (s.Length <= 0) throw new ArgumentException("the entity has no length");
            al.ComWrite(() => al.Append(s));
            return s;
        }
    }
}
