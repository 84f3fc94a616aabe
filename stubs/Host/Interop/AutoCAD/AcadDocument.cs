// Host stand-in: Autodesk.AutoCAD.Interop.AcadDocument, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadDocument
    {
        object ActiveLayer { get; set; }
        object Blocks { get; set; }
        object Database { get; set; }
        string FullName { get; set; }
        string GetVariable(string arg0);
        object HandleToObject(object handle_Renamed);
        Autodesk.AutoCAD.Interop.Common.AcadLayers Layers { get; set; }
        Autodesk.AutoCAD.Interop.Common.AcadModelSpace ModelSpace { get; set; }
        object ObjectIdToObject(object eName);
        bool ObjectSnapMode { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworks PipeNetworks { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; set; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccPointStyle> PointStyles { get; set; }
        Autodesk.AutoCAD.Interop.AcadSelectionSets SelectionSets { get; }
        object Settings { get; set; }
        object TextStyles { get; set; }
        object Utility { get; set; }
        string Path { get; set; }
        void SendCommand(string cmd);
    }
}
