// Host stand-in: Autodesk.AECC.Interop.Land.AeccDatabase, part of the civil add-on's COM automation; served by
// StandIn.ComDatabase.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccDatabase
    {
        /// <summary>The feature line styles (Item by position or name).</summary>
        object FeatureLineStyles { get; }
        Autodesk.AECC.Interop.Land.AeccProfileStyles LandProfileStyles { get; set; }
        Autodesk.AutoCAD.Interop.Common.AcadLayers Layers { get; }
        Autodesk.AutoCAD.Interop.Common.AcadModelSpace ModelSpace { get; }
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; }
        Autodesk.AECC.Interop.Land.AeccLabelStyles PointLabelStyles { get; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; }
        object Settings { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaces Surfaces { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyles SurfaceStyles { get; }
    }
}
