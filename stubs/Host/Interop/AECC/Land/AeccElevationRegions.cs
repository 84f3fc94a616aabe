// Host stand-in: Autodesk.AECC.Interop.Land.AeccElevationRegions, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccElevationRegions : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccElevationRegion this[object index] { get; }
    }
}
