// Host stand-in: Autodesk.Civil.DatabaseServices.Parcel, part of the civil add-on: a parcel of a site (SiteId), a
// closed boundary of vertices with bulges whose area and perimeter are computed from it, with its user-defined
// property classification and values. The COM side (AeccParcel) is the same object: one loop of line and curve
// elements, each reporting the site's parcel segment that runs along it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbFace", "AECC_PARCEL")]
    public partial class Parcel : Entity, AeccParcel, AeccParcelStatistics, ISiteMember
    {
        private double area;
        /// <summary>Persisted: the area; computed from the boundary when the parcel has one.</summary>
        [Persisted] public double Area { get => Vertices.Count > 2 ? Boundary().Area : area; set => area = value; }
        public string Name { get; set; } = "";
        public ObjectId SiteId { get; set; }
        public string StyleName { get; set; } = "Standard";
        /// <summary>Persisted: the name of the user-defined property classification the parcel uses.</summary>
        public string UDPClassificationName { get; set; } = "Unclassified";
        /// <summary>Persisted: the user-defined property values, by property name, as text.</summary>
        [Persisted] internal Dictionary<string, string> UDPValues { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Persisted: the boundary, a closed run of vertices with the bulge of the side after each.</summary>
        [Persisted] internal List<Point2d> Vertices { get; set; } = new List<Point2d>();
        [Persisted] internal List<double> Bulges { get; set; } = new List<double>();

        internal Polyline Boundary()
        {
            var p = new Polyline { Closed = true };
            for (int i = 0; i < Vertices.Count; i++) p.AddVertexAt(i, Vertices[i], i < Bulges.Count ? Bulges[i] : 0, 0, 0);
            return p;
        }
        public double Perimeter => Boundary().Length;
        protected override IEnumerable<Point3d> Points() => Vertices.Select(v => new Point3d(v.X, v.Y, 0));
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < Vertices.Count; i++) { var p = m.Transform(new Point3d(Vertices[i].X, Vertices[i].Y, 0)); Vertices[i] = new Point2d(p.X, p.Y); } }

        /// <summary>The value of a parcel property of the drawing, typed as its definition; an unknown name fails.</summary>
        public object GetUserDefinedPropertyValue(string name)
        {
            var udp = UDPClassification.Of(Database, "Parcel").SelectMany(c => c.UDPs).FirstOrDefault(u => string.Equals(u.Name, name, StringComparison.OrdinalIgnoreCase))
                ?? throw new ArgumentException("there is no parcel property " + name);
            return udp.ValueOf(UDPValues);
        }
        object AeccParcel.GetUserDefinedPropertyValue(object name) => GetUserDefinedPropertyValue(Convert.ToString(name));
        string AeccParcel.ObjectID => ObjectId.OldId.ToString();
        /// <summary>The style of the parcel's area label (Nothing without a label); set by the style or its name.</summary>
        object AeccParcel.AreaLabelStyle
        {
            get => AreaLabel?.StyleId.Target as Autodesk.Civil.DatabaseServices.Styles.LabelStyle;
            set
            {
                var label = AreaLabel ?? throw new InvalidOperationException("the parcel " + Name + " has no area label");
                label.UpgradeOpen();
                label.StyleId = (value as Autodesk.Civil.DatabaseServices.Styles.LabelStyle ?? Database.Live<Autodesk.Civil.DatabaseServices.Styles.LabelStyle>().FirstOrDefault(s => s.Kind == Autodesk.Civil.DatabaseServices.Styles.LabelStyleKind.ParcelArea && string.Equals(s.Name, Convert.ToString(value), StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("there is no parcel area label style " + value)).ObjectId;
            }
        }
        private ParcelAreaLabel AreaLabel => Database?.Live<ParcelAreaLabel>().FirstOrDefault(l => l.FeatureId == ObjectId);
        void AeccParcel.GetBoundingBox(ref object minPoint, ref object maxPoint) => ((Autodesk.AutoCAD.Interop.Common.AcadEntity)this).GetBoundingBox(ref minPoint, ref maxPoint);
        /// <summary>One loop: the boundary's sides as line and curve elements.</summary>
        object AeccParcel.ParcelLoops => new[] { new StandIn.ComParcelLoop(Elements()) };
        AeccParcelStatistics AeccParcel.Statistics => this;
        string AeccParcel.StyleName => StyleName;
        object AeccParcelStatistics.Area { get => Area; set => throw new NotSupportedException("the area is computed"); }
        object AeccParcelStatistics.Perimeter { get => Perimeter; set => throw new NotSupportedException("the perimeter is computed"); }

        /// <summary>The boundary as line and curve elements, each with the site's segment that holds it.</summary>
        internal List<AeccParcelSegmentElement> Elements()
        {
            var segs = SiteId.IsNull ? new ParcelSegment[0] : ((Site)SiteId.GetObject(OpenMode.ForRead)).Members<ParcelSegment>();
            var l = new List<AeccParcelSegmentElement>();
            for (int i = 0; i < Vertices.Count; i++)
            {
                var a = Vertices[i]; var b = Vertices[(i + 1) % Vertices.Count]; var bulge = i < Bulges.Count ? Bulges[i] : 0;
                l.Add(StandIn.ParcelElement.Of(a, b, bulge, segs.FirstOrDefault(s => s.Holds(a, b, bulge))));
            }
            return l;
        }
    }
}

namespace StandIn
{
    /// <summary>A line or curve of a parcel boundary or of a parcel segment.</summary>
    public class ParcelElement : AeccParcelSegmentElement
    {
        private readonly Point2d a, b;
        private readonly AeccParcelSegment segment;
        protected ParcelElement(Point2d start, Point2d end, AeccParcelSegment seg) { a = start; b = end; segment = seg; }
        public static AeccParcelSegmentElement Of(Point2d start, Point2d end, double bulge, AeccParcelSegment seg) =>
            Math.Abs(bulge) < 1e-12 ? new ParcelLineElement(start, end, seg) : (AeccParcelSegmentElement)new ParcelCurveElement(start, end, bulge, seg);
        public double StartX => a.X; public double StartY => a.Y; public double StartZ => 0;
        public double EndX => b.X; public double EndY => b.Y; public double EndZ => 0;
        public AeccParcelSegment ParcelSegment => segment;
    }
    public class ParcelLineElement : ParcelElement, AeccParcelSegmentLine { internal ParcelLineElement(Point2d s, Point2d e, AeccParcelSegment seg) : base(s, e, seg) { } }
    public class ParcelCurveElement : ParcelElement, AeccParcelSegmentCurve
    {
        internal ParcelCurveElement(Point2d s, Point2d e, double bulge, AeccParcelSegment seg) : base(s, e, seg) { Bulge = bulge; }
        public double Bulge { get; }
    }

    public class ComParcelLoop : ComList<AeccParcelSegmentElement>, AeccParcelLoop
    {
        internal ComParcelLoop(IEnumerable<AeccParcelSegmentElement> e) : base(e) { }
        public AeccParcelSegmentElement this[object index] => Find(index);
    }
}
