// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveCircular, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurveCircular
    {
        double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        object Radius { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
    }
}
