// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveParabolic, part of the civil add-on's COM automation: a PVI with a vertical
// curve (StandIn.ComProfilePVI).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurveParabolic : AeccProfilePVICurve
    {
        double K { get; set; }
        double Radius { get; }
    }
}
