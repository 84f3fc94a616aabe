// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfileParabolaSymmetric : ProfileEntity
    {
        public object CurveType { get; set; }
        public double PVIStation { get; set; }
        public double HighLowPointStation { get; set; }
    }
}
