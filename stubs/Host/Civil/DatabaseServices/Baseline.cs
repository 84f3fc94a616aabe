// Host stand-in: Autodesk.Civil.DatabaseServices.Baseline, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Baseline
    {
        public object AlignmentId { get; set; }
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.BaselineRegion> BaselineRegions { get; set; }
    }
}
