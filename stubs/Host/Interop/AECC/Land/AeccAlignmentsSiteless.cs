// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentsSiteless : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccAlignment Add(string name, string layer, string style, string labelStyle);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignment this[object i] { get; }
    }
}
