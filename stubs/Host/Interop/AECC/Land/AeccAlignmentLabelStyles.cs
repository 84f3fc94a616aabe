// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentLabelStyles
    {
        object CurveLabelStyles { get; set; }
        object LineLabelStyles { get; set; }
        object SpiralLabelStyles { get; set; }
        object StationOffsetLabelStyles { get; set; }
        object TangentIntersectionLabelStyles { get; set; }
    }
}
