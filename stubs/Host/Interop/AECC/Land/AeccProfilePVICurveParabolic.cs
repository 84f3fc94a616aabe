// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveParabolic, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurveParabolic
    {
        double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        double K { get; set; }
        object Radius { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
    }
}
