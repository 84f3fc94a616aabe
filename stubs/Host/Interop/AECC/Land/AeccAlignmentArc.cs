// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentArc, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentArc
    {
        double EndEasting { get; set; }
        double EndNorthing { get; set; }
        int Id { get; set; }
        double StartingStation { get; set; }
    }
}
