// Host stand-in: Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation, part of the civil add-on: a critical
// station of an alignment's superelevation (an object the alignment owns): its kind, the cross slope and smoothing
// length of each lane and shoulder segment it sets (keyed by SuperelevationCrossSegmentType name) and the segments
// that break grade there.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [OwnedBy(typeof(Alignment))]
    public partial class SuperelevationCriticalStation : DBObject
    {
        public double Station { get; set; }
        public string StationType { get; set; } = "";
        public string TransitionDescription { get; set; } = "";
        public Dictionary<string, double> Slopes { get; set; } = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<string, double> SmoothingLengths { get; set; } = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase);
        public List<string> GradeBreaks { get; set; } = new List<string>();

        /// <summary>The cross slope of a segment; fails for a segment the station does not set.</summary>
        public double GetSlope(SuperelevationCrossSegmentType segment) =>
            Slopes.TryGetValue(segment.ToString(), out var v) ? v : throw new InvalidOperationException("the station sets no slope for " + segment);
        /// <summary>The smoothing length of a segment; fails for a segment the station does not set.</summary>
        public double GetSmoothingLength(SuperelevationCrossSegmentType segment) =>
            SmoothingLengths.TryGetValue(segment.ToString(), out var v) ? v : throw new InvalidOperationException("the station sets no smoothing length for " + segment);
        public bool IsGradeBreak(SuperelevationCrossSegmentType segment) => GradeBreaks.Contains(segment.ToString());
    }
}
