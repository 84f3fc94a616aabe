// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointStyles : System.Collections.IEnumerable
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointStyle this[int i] { get; }
    }
}
