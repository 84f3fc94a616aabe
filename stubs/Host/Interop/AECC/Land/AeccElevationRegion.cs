// Host stand-in: Autodesk.AECC.Interop.Land.AeccElevationRegion, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccElevationRegion
    {
        int Color { get; set; }
        double MaximumElevation { get; set; }
        double MinimumElevation { get; set; }
    }
}
