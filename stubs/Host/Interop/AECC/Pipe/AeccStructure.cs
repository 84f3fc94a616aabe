// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructure, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructure
    {
        Autodesk.AECC.Interop.Land.AeccAlignment Alignment { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccStructureBoundingShape BoundingShape { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipe ConnectedPipe(object i);
        string ConnectedPipeNames { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipe ConnectedPipes(int i);
        double ConnectedPipesCount { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy ControlSumpBy { get; set; }
        string Description { get; set; }
        object Handle { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipe this[int k] { get; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartDataRecord PartDataRecord { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartFamily PartFamily { get; set; }
        int PartType { get; set; }
        object Position { get; set; }
        void ResizeByPipeDepths();
        void ResizeJunctionStructureByRimAndSumpElevations(object guid, object rimElevation, object sumpElevation);
        double RimElevation { get; set; }
        double Rotation { get; set; }
        double StructureDiameterOrWidth { get; set; }
        object StructureHeight { get; set; }
        double StructureInnerDiameterOrWidth { get; set; }
        double StructureLength { get; set; }
        double SumpDepth { get; set; }
        double SumpElevation { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurface Surface { get; set; }
        void Update();
        string Name { get; set; }
    }
}
