// Host stand-in: Autodesk.AutoCAD.Interop.AcadDocument, part of the CAD host's COM automation; served by
// StandIn.ComDocument, which is also the document of the civil add-on (AeccDocument).
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadDocument
    {
        /// <summary>The current layer (an AcadLayer); setting it makes that layer current.</summary>
        object ActiveLayer { get; set; }
        /// <summary>The block definitions (AcadBlocks).</summary>
        object Blocks { get; }
        /// <summary>The civil add-on's database of the drawing (AeccDatabase).</summary>
        object Database { get; }
        string FullName { get; }
        string GetVariable(string name);
        object HandleToObject(object handle);
        Autodesk.AutoCAD.Interop.Common.AcadLayers Layers { get; }
        Autodesk.AutoCAD.Interop.Common.AcadModelSpace ModelSpace { get; }
        object ObjectIdToObject(object id);
        bool ObjectSnapMode { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworks PipeNetworks { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; }
        Autodesk.AECC.Interop.Land.AeccPointStyles PointStyles { get; }
        /// <summary>The named selection sets of the document.</summary>
        Autodesk.AutoCAD.Interop.AcadSelectionSets SelectionSets { get; }
        object Settings { get; }
        object TextStyles { get; set; }
        object Utility { get; set; }
        string Path { get; }
        void SendCommand(string cmd);
    }
}
