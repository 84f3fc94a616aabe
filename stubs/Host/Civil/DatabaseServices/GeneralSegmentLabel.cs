// Host stand-in: Autodesk.Civil.DatabaseServices.GeneralSegmentLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class GeneralSegmentLabel : Label
    {
        public object FeatureId { get; set; }
        public object Ratio { get; set; }
        public bool Reversed { get; set; }
    }
}
