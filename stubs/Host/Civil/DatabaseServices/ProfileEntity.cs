// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileEntity, part of the civil add-on: one tangent or vertical
// curve of a profile, computed from its PVIs (Profile.Layout). Its COM face (aeccProfileTangent,
// AeccProfileCurveParabolic, aeccProfileCurveCircular, AeccProfileCurveAsymmetric) is the same object.
using System;
using Autodesk.AECC.Interop.Land;

namespace Autodesk.Civil.DatabaseServices
{
    public abstract partial class ProfileEntity
    {
        public int EntityId { get; internal set; }
        public int EntityBefore { get; internal set; }
        public int EntityAfter { get; internal set; }
        public double StartStation { get; private set; }
        public double EndStation { get; private set; }
        public double Length => EndStation - StartStation;
        public double StartElevation => ElevationAt(StartStation);
        public double EndElevation => ElevationAt(EndStation);
        public double GradeIn { get; private set; }
        public double GradeOut { get; private set; }
        public abstract ProfileEntityType EntityType { get; }
        /// <summary>COM: the entity type.</summary>
        public abstract AeccProfileEntityType Type { get; }
        protected double PviStation, PviElevation;
        internal double PVIStationOf => PviStation;

        internal void Set(double start, double end, double pviStation, double pviElevation, double gradeIn, double gradeOut)
        {
            StartStation = start; EndStation = end; PviStation = pviStation; PviElevation = pviElevation; GradeIn = gradeIn; GradeOut = gradeOut;
        }

        /// <summary>
        /// The elevation at a station: on a tangent the line through the PVI; on a curve the parabola of Length1 before
        /// and Length2 after the PVI, which lies (g2 - g1) L1 L2 / 2 (L1 + L2) off the PVI.
        /// </summary>
        internal virtual double ElevationAt(double s)
        {
            double l1 = PviStation - StartStation, l2 = EndStation - PviStation;
            double e = (GradeOut - GradeIn) * l1 * l2 / (2 * (l1 + l2));
            if (s <= PviStation) { var x = (s - StartStation) / l1; return PviElevation - GradeIn * (PviStation - s) + e * x * x; }
            var y = (EndStation - s) / l2;
            return PviElevation + GradeOut * (s - PviStation) + e * y * y;
        }
    }

    /// <summary>Stand-in only: the common part of the vertical curves.</summary>
    public abstract partial class ProfileCurve : ProfileEntity
    {
        public double PVIStation => PviStation;
        public double PVIElevation => PviElevation;
        public VerticalCurveType CurveType => GradeOut < GradeIn ? VerticalCurveType.Crest : VerticalCurveType.Sag;
        /// <summary>K: the length per percent of grade change.</summary>
        public double K => Length / Math.Abs((GradeOut - GradeIn) * 100);
        /// <summary>The station where the curve is level; fails when it is not level anywhere on it.</summary>
        public double HighLowPointStation
        {
            get
            {
                double l1 = PviStation - StartStation, l2 = EndStation - PviStation, e = (GradeOut - GradeIn) * l1 * l2 / (2 * (l1 + l2));
                // first part: slope g1 + 2 e x / l1^2 (x from the start); second part: g2 - 2 e y / l2^2 (y back from the end)
                var x = -GradeIn * l1 * l1 / (2 * e);
                if (e != 0 && x >= 0 && x <= l1) return StartStation + x;
                var y = GradeOut * l2 * l2 / (2 * e);
                if (e != 0 && y >= 0 && y <= l2) return EndStation - y;
                throw new InvalidOperationException("the curve has no high or low point");
            }
        }
    }

    public partial class ProfileTangent : ProfileEntity, aeccProfileTangent
    {
        public override ProfileEntityType EntityType => ProfileEntityType.Tangent;
        public override AeccProfileEntityType Type => AeccProfileEntityType.aeccProfileEntityTangent;
        internal override double ElevationAt(double s) => PviElevation + GradeIn * (s - PviStation);
    }

    public partial class ProfileParabolaSymmetric : ProfileCurve, AeccProfileCurveParabolic
    {
        public override ProfileEntityType EntityType => ProfileEntityType.ParabolaSymmetric;
        public override AeccProfileEntityType Type => AeccProfileEntityType.aeccProfileEntityCurveSymmetricParabola;
    }

    public partial class ProfileParabolaAsymmetric : ProfileCurve, AeccProfileCurveAsymmetric
    {
        public override ProfileEntityType EntityType => ProfileEntityType.ParabolaAsymmetric;
        public override AeccProfileEntityType Type => AeccProfileEntityType.aeccProfileEntityCurveAsymmetricParabola;
    }

    public partial class ProfileCircular : ProfileCurve, aeccProfileCurveCircular
    {
        public double Radius { get; internal set; }
        public override ProfileEntityType EntityType => ProfileEntityType.Circular;
        public override AeccProfileEntityType Type => AeccProfileEntityType.aeccProfileEntityCurveCircular;
    }
}
