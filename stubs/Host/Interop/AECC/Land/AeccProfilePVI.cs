// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVI, part of the civil add-on's COM automation: a PVI of a
// profile (StandIn.ComProfilePVI); its curve faces are AeccProfilePVICurveParabolic, -Circular and -Asymmetric.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVI
    {
        double Elevation { get; set; }
        double GradeIn { get; set; }
        double GradeOut { get; set; }
        double Station { get; set; }
    }
}
