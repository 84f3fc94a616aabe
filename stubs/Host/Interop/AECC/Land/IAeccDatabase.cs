// Host stand-in: Autodesk.AECC.Interop.Land.IAeccDatabase, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface IAeccDatabase
    {
        Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyles AlignmentLabelStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignmentStyles AlignmentStyles();
        Autodesk.AECC.Interop.Land.AeccParcelLabelStyles ParcelLabelStyles();
        Autodesk.AECC.Interop.Land.AeccParcelStyles ParcelStyles();
        Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification ParcelUserDefinedPropertyClassifications(int j);
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; set; }
        Autodesk.AECC.Interop.Land.AeccLabelStyles PointLabelStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointStyles PointStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccSites Sites { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaces Surfaces { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyles SurfaceStyles();
        object ModelSpace { get; set; }
    }
}
