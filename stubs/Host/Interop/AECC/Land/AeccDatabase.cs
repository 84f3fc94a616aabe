// Host stand-in: Autodesk.AECC.Interop.Land.AeccDatabase, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccDatabase
    {
        StandIn.ComCollection<Autodesk.AECC.Interop.Land.AeccFeatureLineStyle> FeatureLineStyles { get; }
        Autodesk.AECC.Interop.Land.AeccProfileStyles LandProfileStyles { get; set; }
        object Layers();
        object ModelSpace { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccPointGroup> PointGroups { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccLabelStyle> PointLabelStyles { get; set; }
        object Points { get; set; }
        object Settings { get; set; }
        object Surfaces { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle SurfaceStyles(int i = default);
    }
}
