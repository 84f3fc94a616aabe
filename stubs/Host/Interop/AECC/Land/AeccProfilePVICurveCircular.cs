// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveCircular, part of the civil add-on's COM automation: a PVI with a vertical
// curve (StandIn.ComProfilePVI).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurveCircular : AeccProfilePVICurve
    {
        double Radius { get; set; }
    }
}
