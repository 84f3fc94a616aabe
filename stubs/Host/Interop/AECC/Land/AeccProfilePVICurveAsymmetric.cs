// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveAsymmetric, part of the civil add-on's COM automation: a PVI with a vertical
// curve (StandIn.ComProfilePVI).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurveAsymmetric : AeccProfilePVICurve
    {
        double VerticalLength1 { get; set; }
        double VerticalLength2 { get; set; }
    }
}
