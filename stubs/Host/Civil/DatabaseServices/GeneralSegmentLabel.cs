// Host stand-in: Autodesk.Civil.DatabaseServices.GeneralSegmentLabel, part of the civil add-on: a label on a segment
// of a line, arc or polyline; Ratio is the polyline parameter it sits at (segment index and fraction).
using System;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbGeneralLabel", "AECC_GENERAL_SEGMENT_LABEL")]
    public partial class GeneralSegmentLabel : Label
    {
        public double Ratio { get; set; }
        public bool Reversed { get; set; }
    }
}
