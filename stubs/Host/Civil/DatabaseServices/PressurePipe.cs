// Host stand-in: Autodesk.Civil.DatabaseServices.PressurePipe, part of the civil add-on: a pressure pipe from StartPoint
// to EndPoint (its centre line; a Bulge makes it an arc in plan, its elevation running evenly along it), connected at
// each end to a fitting, appurtenance or pipe (StartPartId, EndPartId) or to nothing. The stand-in's pressure pipes
// have no vertical bends.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbPressurePipe", "AECC_PRESSURE_PIPE")]
    public partial class PressurePipe : PressurePart
    {
        public Point3d StartPoint { get; set; }
        public Point3d EndPoint { get; set; }
        public double Bulge { get; set; }
        public ObjectId StartPartId { get; set; }
        public ObjectId EndPartId { get; set; }
        public double InnerDiameter { get; set; }
        public double OuterDiameter { get; set; }

        public double WallThickness => (OuterDiameter - InnerDiameter) / 2;
        public double StartElevation => StartPoint.Z;
        public double EndElevation => EndPoint.Z;
        /// <summary>Rise over plan length along the pipe.</summary>
        public double Slope { get { var l = PlanLength; return l == 0 ? 0 : (EndPoint.Z - StartPoint.Z) / l; } }
        public bool HasVerticalSegments => false;
        public IEnumerable<PressurePipeVerticalSegment> GetVerticalSegments() => new List<PressurePipeVerticalSegment>();

        private double PlanLength
        {
            get
            {
                double chord = new Point2d(StartPoint.X, StartPoint.Y).GetDistanceTo(new Point2d(EndPoint.X, EndPoint.Y));
                if (Math.Abs(Bulge) < 1e-12 || chord == 0) return chord;
                double theta = 4 * Math.Atan(Bulge);
                return Math.Abs(chord / (2 * Math.Sin(theta / 2)) * theta);
            }
        }

        /// <summary>The plan path: the chord, or 32 pieces of the arc, with the elevation running evenly.</summary>
        internal override List<Point3d> PlanPath()
        {
            var pl = new Polyline();
            pl.AddVertexAt(0, new Point2d(StartPoint.X, StartPoint.Y), Bulge, 0, 0);
            pl.AddVertexAt(1, new Point2d(EndPoint.X, EndPoint.Y), 0, 0, 0);
            var pts = pl.PlanPath();
            return pts.Select((p, i) => new Point3d(p.X, p.Y, StartPoint.Z + (EndPoint.Z - StartPoint.Z) * i / (pts.Count - 1))).ToList();
        }
        protected override IEnumerable<Point3d> Points() => PlanPath();
        public override void TransformBy(Matrix3d m) { StartPoint = m.Transform(StartPoint); EndPoint = m.Transform(EndPoint); }
    }

    /// <summary>A vertical bend of a pressure pipe (the stand-in's pipes have none).</summary>
    public sealed class PressurePipeVerticalSegment
    {
        public double StartParameter { get; set; }
        public double EndParameter { get; set; }
        public double StartElevation { get; set; }
        public double EndElevation { get; set; }
    }
}
