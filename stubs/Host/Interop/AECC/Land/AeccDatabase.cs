// Host stand-in: Autodesk.AECC.Interop.Land.AeccDatabase, part of the civil add-on's COM automation; served by
// StandIn.ComDatabase.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccDatabase
    {
        Autodesk.AECC.Interop.Land.AeccFeatureLineStyle FeatureLineStyles(object value);
        Autodesk.AECC.Interop.Land.AeccProfileStyles LandProfileStyles { get; set; }
        object Layers();
        object ModelSpace { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; }
        Autodesk.AECC.Interop.Land.AeccLabelStyles PointLabelStyles { get; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; }
        object Settings { get; }
        object Surfaces { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle SurfaceStyles(int i = default);
    }
}
