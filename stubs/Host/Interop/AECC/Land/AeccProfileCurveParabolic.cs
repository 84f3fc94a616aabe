// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileCurveParabolic, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileCurveParabolic
    {
        double EndElevation { get; set; }
        double EndStation { get; set; }
        object Length { get; set; }
        double PVIElevation { get; set; }
        double PVIStation { get; set; }
        double StartElevation { get; set; }
        double StartStation { get; set; }
    }
}
