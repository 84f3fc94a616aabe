// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentTangent, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentTangent
    {
        double EndEasting { get; set; }
        double EndNorthing { get; set; }
        int Id { get; set; }
        double StartEasting { get; set; }
        double StartingStation { get; set; }
        double StartNorthing { get; set; }
    }
}
