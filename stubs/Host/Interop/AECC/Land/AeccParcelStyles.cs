// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelStyles
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelStyle this[int i] { get; }
    }
}
