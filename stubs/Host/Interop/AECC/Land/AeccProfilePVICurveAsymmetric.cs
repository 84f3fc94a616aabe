// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveAsymmetric, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVICurveAsymmetric
    {
        double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
        object VerticalLength1 { get; set; }
        object VerticalLength2 { get; set; }
    }
}
