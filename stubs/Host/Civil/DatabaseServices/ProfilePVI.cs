// Host stand-in: Autodesk.Civil.DatabaseServices.ProfilePVI, part of the civil add-on: a point of vertical
// intersection of a profile, with the vertical curve at it (none, parabola of CurveLength, circular of Radius, or
// asymmetric of Length1 before and Length2 after).
using System;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [OwnedBy(typeof(Profile))]
    public partial class ProfilePVI : DBObject
    {
        public double Station { get; set; }
        public double Elevation { get; set; }
        public AeccProfilePVICurveType CurveType { get; set; } = AeccProfilePVICurveType.aeccProfileTangent;
        public double CurveLength { get; set; }
        public double Radius { get; set; }
        public double Length1 { get; set; }
        public double Length2 { get; set; }
        internal Profile Owner => (Profile)OwnerId.Target;
        /// <summary>The vertical curve at this PVI, or Nothing.</summary>
        public ProfileEntity VerticalCurve => Owner.Layout().FirstOrDefault(e => !(e is ProfileTangent) && Math.Abs(e.PVIStationOf - Station) < 1e-9);

        /// <summary>The kind of the vertical curve at this PVI (Tangent when there is none).</summary>
        public ProfileEntityType PVIType => VerticalCurve?.EntityType ?? ProfileEntityType.Tangent;

        /// <summary>The lengths of the curve before and after the PVI, given the grades in and out.</summary>
        internal (double, double) Lengths(double gradeIn, double gradeOut)
        {
            switch (CurveType)
            {
                case AeccProfilePVICurveType.aeccParabola: return (CurveLength / 2, CurveLength / 2);
                case AeccProfilePVICurveType.aeccProfileArc: var l = Radius * Math.Abs(gradeOut - gradeIn); return (l / 2, l / 2);
                case AeccProfilePVICurveType.aeccAsymmetric: return (Length1, Length2);
                default: return (0, 0);
            }
        }
    }
}
