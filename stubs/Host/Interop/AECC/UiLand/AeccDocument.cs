// Host stand-in: Autodesk.AECC.Interop.UiLand.AeccDocument, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.UiLand
{
    public partial interface AeccDocument
    {
        object AlignmentLabelStyleSets(int arg0);
        object AlignmentsSiteless { get; set; }
        object GetVariable(string arg0);
        Autodesk.AutoCAD.Interop.Common.AcadEntity ObjectIdToObject(object toInt64);
        string Path { get; set; }
        Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets PointDescriptionKeySets { get; set; }
        object PointGroups();
        object PointLabelStyles(string pointStyleName = default);
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; set; }
        object PointStyles { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccProfileViewStyle> ProfileViewStyles { get; set; }
        object SelectionSets { get; set; }
        object Settings { get; set; }
        Autodesk.AECC.Interop.Land.AeccSites Sites { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaces Surfaces { get; }
        object SurfaceStyles { get; set; }
    }
}
