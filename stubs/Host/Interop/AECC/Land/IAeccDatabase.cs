// Host stand-in: Autodesk.AECC.Interop.Land.IAeccDatabase, part of the civil add-on's COM automation; served by
// StandIn.ComDatabase.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface IAeccDatabase
    {
        Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyles AlignmentLabelStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignmentStyles AlignmentStyles();
        Autodesk.AECC.Interop.Land.AeccParcelLabelStyles ParcelLabelStyles();
        Autodesk.AECC.Interop.Land.AeccParcelStyles ParcelStyles();
        Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassifications ParcelUserDefinedPropertyClassifications { get; }
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; }
        Autodesk.AECC.Interop.Land.AeccLabelStyles PointLabelStyles { get; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; }
        Autodesk.AECC.Interop.Land.AeccPointStyles PointStyles { get; }
        Autodesk.AECC.Interop.Land.AeccSites Sites { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaces Surfaces { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyles SurfaceStyles { get; }
        Autodesk.AutoCAD.Interop.Common.AcadModelSpace ModelSpace { get; }
    }
}
