// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructure, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Structure.
using Autodesk.AECC.Interop.Land;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructure
    {
        string Name { get; set; }
        string Description { get; set; }
        string Handle { get; }
        long ObjectID { get; }
        string ObjectName { get; }
        AeccAlignment Alignment { get; set; }
        AeccSurface Surface { get; set; }
        AeccStructureBoundingShape BoundingShape { get; }
        /// <summary>The connected pipe at a position (0-based).</summary>
        AeccPipe ConnectedPipe(int i);
        AeccPipe ConnectedPipes(int i);
        AeccStructureStyle Style { get; set; }
        AeccPipe this[int i] { get; }
        int ConnectedPipesCount { get; }
        string ConnectedPipeNames { get; }
        AeccStructureControlSumpBy ControlSumpBy { get; set; }
        AeccPartDataRecord PartDataRecord { get; }
        AeccPartFamily PartFamily { get; }
        /// <summary>101 for a null structure, 100 for any other.</summary>
        int PartType { get; }
        AeccGeoEntityPosition Position { get; }
        void ResizeByPipeDepths();
        void ResizeJunctionStructureByRimAndSumpElevations(string partFamilyGuid, double rimElevation, double sumpElevation);
        double RimElevation { get; set; }
        double Rotation { get; set; }
        double StructureDiameterOrWidth { get; }
        double StructureHeight { get; }
        double StructureInnerDiameterOrWidth { get; }
        double StructureLength { get; }
        double SumpDepth { get; set; }
        double SumpElevation { get; set; }
        void SetUdpProperty(string description, string value);
        void Update();
    }
}
