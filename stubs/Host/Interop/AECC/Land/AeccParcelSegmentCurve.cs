// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelSegmentCurve, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelSegmentCurve
    {
        double Bulge { get; set; }
        double EndX { get; set; }
        double EndY { get; set; }
        double EndZ { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelSegment ParcelSegment { get; set; }
        double StartX { get; set; }
        double StartY { get; set; }
        double StartZ { get; set; }
    }
}
