// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLines, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLandFeatureLines
    {
        Autodesk.AECC.Interop.Land.AeccLandFeatureLine AddFromPolyline(object pline_name, object q_FeatureLineStyle);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccLandFeatureLine this[int j] { get; }
    }
}
