// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignments, part of the civil add-on's COM automation: the
// alignments of a site (StandIn.ComAlignments).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignments : System.Collections.IEnumerable
    {
        double Count { get; }
        Autodesk.AECC.Interop.Land.AeccAlignment this[object index] { get; }
    }
}
