// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless, part of the civil add-on's COM automation: the
// alignments of a drawing that belong to no site (StandIn.ComAlignments).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentsSiteless : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccAlignment Add(string name, string layer, string style, string labelStyleSet);
        double Count { get; }
        Autodesk.AECC.Interop.Land.AeccAlignment this[object index] { get; }
    }
}
