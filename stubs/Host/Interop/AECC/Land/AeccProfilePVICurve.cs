// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurve, part of the civil add-on's COM automation: a PVI with a vertical
// curve (StandIn.ComProfilePVI).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurve : AeccProfilePVI
    {
        double CurveLength { get; set; }
        AeccProfileVerticalCurveType VerticalCurveType { get; }

    }
}
