// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceStyles, part of the civil add-on's COM automation; served by
// StandIn.ComSurfaceStyles.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceStyles : System.Collections.IEnumerable
    {
        double Count { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle this[object i] { get; }
    }
}
