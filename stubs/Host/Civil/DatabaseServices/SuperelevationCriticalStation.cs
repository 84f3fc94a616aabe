// Host stand-in: Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class SuperelevationCriticalStation
    {
        public double GetSlope(Autodesk.Civil.SuperelevationCrossSegmentType segType) { throw new NotImplementedException(); }
        public double GetSmoothingLength(Autodesk.Civil.SuperelevationCrossSegmentType segType) { throw new NotImplementedException(); }
        public object IsGradeBreak(object leftOutLane) { throw new NotImplementedException(); }
        public object Station { get; set; }
        public object StationType { get; set; }
        public object TransitionDescription { get; set; }
    }
}
