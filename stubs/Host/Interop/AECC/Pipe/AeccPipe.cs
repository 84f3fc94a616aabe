// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipe, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Pipe.
using Autodesk.AECC.Interop.Land;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipe : IAeccPipe
    {
        AeccAlignment Alignment { get; set; }
        string Description { get; set; }
        double EGLDown { get; set; }
        double EGLUp { get; set; }
        double HGLDown { get; set; }
        double HGLUp { get; set; }
        /// <summary>The end points of the centre line; writing X, Y or Z of one moves that end.</summary>
        AeccGeoEntityPosition StartPoint { get; }
        AeccGeoEntityPosition EndPoint { get; }
        AeccStructure StartStructure { get; }
        AeccStructure EndStructure { get; }
        AeccPipeFlowDirection FlowDirection { get; set; }
        void GetXData(string appName, out object xdataTypes, out object xdataValues);
        void SetXData(short[] xDataTypes, object[] xDataValues);
        /// <summary>A VARIANT holding the inside diameter or width (the plug-in casts it).</summary>
        object InnerDiameterOrWidth { get; }
        double InnerHeight { get; }
        double OuterDiameterOrWidth { get; }
        double OuterHeight { get; }
        double WallThickness { get; }
        double Length2D { get; }
        double Length3D { get; }
        string Material { get; set; }
        double MaximumCover { get; }
        double MinimumCover { get; }
        long ObjectID { get; }
        AeccPartDataRecord PartDataRecord { get; }
        AeccPartFamily PartFamily { get; }
        string PartSizeName { get; }
        int PartType { get; }
        double[] PointAtParam(double param);
        double Radius { get; }
        void ResizeByInnerDiaOrWidth(string partFamilyGuid, double innerDiaOrWidth, bool useClosestSize);
        double Slope { get; set; }
        AeccPipeStyle Style { get; set; }
        AeccSurface Surface { get; set; }
        void SwapPartFamilyAndSize(string partFamilyGuid, AeccPartSizeFilter sizeFilter);
        int SweptShape { get; }
        void Update();
        object this[double index] { get; }
    }
}
