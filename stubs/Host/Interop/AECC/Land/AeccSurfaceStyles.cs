// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceStyles
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle this[int i] { get; }
    }
}
