// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentArc, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.AlignmentArc.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentArc
    {
        int Id { get; }
        double StartEasting { get; }
        double StartNorthing { get; }
        double EndEasting { get; }
        double EndNorthing { get; }
        double Radius { get; }
        bool Clockwise { get; }
        double StartingStation { get; }
        double Length { get; }
        AeccAlignmentEntityType Type { get; }
        int EntityBefore { get; }
        int EntityAfter { get; }
    }
}
