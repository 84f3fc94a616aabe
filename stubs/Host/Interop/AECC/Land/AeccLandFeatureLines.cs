// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLines, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLandFeatureLines : System.Collections.IEnumerable
    {
        /// <summary>A feature line of a polyline (given by its old-style id), with a style (a style object or its name).</summary>
        AeccLandFeatureLine AddFromPolyline(object polylineOldId, object style);
        int Count { get; }
        AeccLandFeatureLine this[object index] { get; }
    }
}
