// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLines, part of the civil add-on's COM automation: the
// feature lines of a site (StandIn.ComFeatureLines).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLandFeatureLines : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccLandFeatureLine AddFromPolyline(object polylineId, object style);
        double Count { get; }
        Autodesk.AECC.Interop.Land.AeccLandFeatureLine this[int index] { get; }
    }
}
