// Host stand-in: Autodesk.AECC.Interop.Land.aeccProfileCurveCircular, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface aeccProfileCurveCircular
    {
        double EndElevation { get; set; }
        double EndStation { get; set; }
        double PVIElevation { get; set; }
        double PVIStation { get; set; }
        object Radius { get; set; }
        double StartElevation { get; set; }
        double StartStation { get; set; }
    }
}
