// Host stand-in: Autodesk.Civil.DatabaseServices.Parcel, part of the civil add-on: a parcel of a site, a closed
// boundary (vertices with bulges) whose area and perimeter are computed from it. Its COM face is AeccParcel:
// one loop of line and curve elements, each reporting the site's parcel segment that runs along it.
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
        public string Name { get; set; } = "";
        public ObjectId SiteId { get; set; }
        public string StyleName { get; set; } = "Standard";
        public object AreaLabelStyle { get; set; } = "Standard";
        [Persisted] internal List<Point2d> Vertices { get; set; } = new List<Point2d>();
        [Persisted] internal List<double> Bulges { get; set; } = new List<double>();
        /// <summary>User-defined property values by property name.</summary>
        [Persisted] internal Dictionary<string, string> UserDefinedProperties { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        internal Polyline Boundary()
        {
            var p = new Polyline { Closed = true };
            for (int i = 0; i < Vertices.Count; i++) p.AddVertexAt(i, Vertices[i], i < Bulges.Count ? Bulges[i] : 0, 0, 0);
            return p;
        }
        public double Area => Boundary().Area;
        public double Perimeter => Boundary().Length;
        protected override IEnumerable<Point3d> Points() => Vertices.Select(v => new Point3d(v.X, v.Y, 0));
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < Vertices.Count; i++) { var p = m.Transform(new Point3d(Vertices[i].X, Vertices[i].Y, 0)); Vertices[i] = new Point2d(p.X, p.Y); } }

        void AeccParcel.GetBoundingBox(ref object minPoint, ref object maxPoint) => ((Autodesk.AutoCAD.Interop.Common.AcadEntity)this).GetBoundingBox(ref minPoint, ref maxPoint);
        object AeccParcel.GetUserDefinedPropertyValue(object name) =>
            UserDefinedProperties.TryGetValue(Convert.ToString(name), out var v) ? v : throw new ArgumentException("the parcel has no property " + name);
        long AeccParcel.ObjectID => ObjectId.OldId;
        AeccParcelLoops AeccParcel.ParcelLoops => new StandIn.ComParcelLoops(this);
        AeccParcelStatistics AeccParcel.Statistics => this;
        double AeccParcelStatistics.Area => Area;
        double AeccParcelStatistics.Perimeter => Perimeter;

        /// <summary>The boundary as line and curve elements, each with the site's segment that holds it.</summary>
        internal List<AeccParcelSegmentElement> Elements()
        {
            var segs = Database == null || SiteId.IsNull ? new List<ParcelSegment>() : ((Site)SiteId.GetObject(OpenMode.ForRead)).Members<ParcelSegment>().ToList();
            var l = new List<AeccParcelSegmentElement>();
            for (int i = 0; i < Vertices.Count; i++)
            {
                var a = Vertices[i]; var b = Vertices[(i + 1) % Vertices.Count]; var bulge = i < Bulges.Count ? Bulges[i] : 0;
                var owner = segs.FirstOrDefault(s => s.Holds(a, b, bulge));
                l.Add(StandIn.ParcelElement.Of(a, b, bulge, owner));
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
        protected Point2d a, b;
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

    public class ComParcelLoops : AeccParcelLoops
    {
        private readonly Autodesk.Civil.DatabaseServices.Parcel parcel;
        internal ComParcelLoops(Autodesk.Civil.DatabaseServices.Parcel p) { parcel = p; }
        public IEnumerator GetEnumerator() { yield return new ComParcelLoop(parcel.Elements()); }
    }

    public class ComParcelLoop : AeccParcelLoop
    {
        private readonly List<AeccParcelSegmentElement> elements;
        internal ComParcelLoop(List<AeccParcelSegmentElement> e) { elements = e; }
        public int Count => elements.Count;
        public AeccParcelSegmentElement this[object index] => elements[Convert.ToInt32(index)];
        public IEnumerator GetEnumerator() => elements.GetEnumerator();
    }

    public partial class ComParcels : ComCollection<AeccParcel>, AeccParcels
    {
        public ComParcels(Autodesk.Civil.DatabaseServices.Site site) : base(() => site.Members<Autodesk.Civil.DatabaseServices.Parcel>()) { }
        AeccParcel AeccParcels.this[object index] => Item(index);
        object AeccParcels.Properties => throw new NotImplementedException("the stand-in does not serve the parcel properties (user-defined property classifications) yet");
    }
}
