// Host stand-in: Autodesk.AECC.Interop.Land.AeccLabelStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLabelStyles : System.Collections.IEnumerable
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccLabelStyle this[int i] { get; }
    }
}
