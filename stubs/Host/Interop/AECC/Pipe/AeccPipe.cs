// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipe, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipe
    {
        Autodesk.AECC.Interop.Land.AeccAlignment Alignment { get; set; }
        string Description { get; set; }
        double EGLDown { get; set; }
        double EGLUp { get; set; }
        object EndPoint { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccStructure EndStructure { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection FlowDirection { get; set; }
        void GetXData(string appName, object xdataTyped, object xDataValue);
        string Handle { get; set; }
        double HGLDown { get; set; }
        double HGLUp { get; set; }
        object InnerDiameterOrWidth { get; set; }
        object InnerHeight { get; set; }
        object this[double arg0] { get; }
        double Length2D { get; set; }
        double Length3D { get; set; }
        string Material { get; set; }
        double MaximumCover { get; set; }
        double MinimumCover { get; set; }
        string Name { get; set; }
        long ObjectID { get; set; }
        double OuterDiameterOrWidth { get; set; }
        double OuterHeight { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartDataRecord PartDataRecord();
        Autodesk.AECC.Interop.Pipe.AeccPartFamily PartFamily { get; set; }
        string PartSizeName { get; set; }
        object PartType { get; set; }
        object PointAtParam(double arg0);
        object Radius { get; set; }
        void ResizeByInnerDiaOrWidth(object sGuid, double dInnerDiaOrWidth, bool bUseClosestSize);
        void SetXData(short[] xDataTypes, object[] xDataValues);
        double Slope { get; set; }
        object StartPoint { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccStructure StartStructure { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeStyle Style { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurface Surface { get; set; }
        void SwapPartFamilyAndSize(string csPartFamilyGuid, Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter selectedPartSizeFilter);
        int SweptShape { get; set; }
        void Update();
        double WallThickness { get; set; }
    }
}
