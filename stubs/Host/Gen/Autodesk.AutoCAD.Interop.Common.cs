using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface Acad3DPolyline
    {
            bool Closed { get; set; }
        object Coordinates(int i);
        void Move(double[] oT1Point, double[] oT2Point);
    }
    public partial interface AcadArc
    {
    }
    public partial interface AcadAttribute
    {
            string TagString { get; set; }
    }
    public partial interface AcadAttributeReference
    {
            double InsertionPoint(int arg0);
        string TagString { get; set; }
        string TextString { get; set; }
    }
    public partial interface AcadBlock
    {
            double Count { get; set; }
        bool IsXRef { get; set; }
        object this[int i] { get; }
        string Name { get; set; }
    }
    public partial interface AcadBlockReference
    {
            void Delete();
        object GetAttributes();
        string Handle { get; set; }
        double InsertionPoint(int arg0);
        string Layer { get; set; }
        string Name { get; set; }
        double Rotation { get; set; }
        void Update();
    }
    public partial interface AcadBlocks : System.Collections.IEnumerable
    {
    }
    public partial interface AcadDictionaries
    {
            Autodesk.AutoCAD.Interop.Common.AcadDictionary this[string arg0] { get; }
    }
    public partial interface AcadDictionary
    {
            Autodesk.AutoCAD.Interop.Common.AcadTableStyle AddObject(string keyname, string myTableStyleClass);
    }
    public partial interface AcadEntity
    {
            void GetBoundingBox(object boxmodelSize, object modelBox2);
        void GetXData(string arg0, object modelSize, object xData);
        string Handle();
        void Highlight(bool mode);
        string ObjectName { get; set; }
        void SetXData(short[] xcode3, object xdata3);
        void Update();
    }
    public partial interface AcadLayer
    {
            string Name { get; set; }
    }
    public partial interface AcadLayers : System.Collections.IEnumerable
    {
            AcadLayer Add(string tSymbolLayer);
        int Count { get; set; }
        AcadLayer this[string tSymbolLayer] { get; }
    }
    public partial interface AcadLeader
    {
            double ArrowheadSize { get; set; }
        double[] Coordinates { get; set; }
        void Delete();
        string Handle { get; set; }
    }
    public partial interface AcadLine
    {
            void Delete();
        double EndPoint(int arg0);
        double StartPoint(int arg0);
    }
    public partial interface AcadLWPolyline
    {
        object this[object index] { get; }
            double Area { get; set; }
        object Coordinates(int sUserOrder);
        void Delete();
        double Elevation { get; set; }
        double GetBulge(int q_i);
        object IntersectWith(Autodesk.AutoCAD.Interop.Common.AcadLine acadLn1, object acExtendNone);
        object Offset(double value);
    }
    public partial interface AcadModelSpace
    {
            Autodesk.AutoCAD.Interop.Common.AcadTable AddTable(double[] arg0, long arg1, int arg2, int arg3, int arg4);
            Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Add3DPoly(double[] pts);
        Autodesk.AutoCAD.Interop.Common.AcadLWPolyline AddLightWeightPolyline(object plpt);
        Autodesk.AutoCAD.Interop.Common.AcadBlockReference InsertBlock(double[] mylist, string subtagLoc, int arg2, int arg3, int arg4, int arg5);
    }
    public partial interface AcadMText
    {
            void Delete();
        double InsertionPoint(int arg0);
        object TextString { get; set; }
    }
    public partial interface AcadObject
    {
            void Delete();
        object ObjectName { get; set; }
        void SetXData(short[] valueType, object[] values);
    }
    public partial interface AcadPoint
    {
            double Coordinates(int arg0);
        string Layer { get; set; }
    }
    public partial interface AcadPolyline
    {
            object Coordinates(long ip);
        double Elevation { get; set; }
    }
    public partial interface AcadTable
    {
            int Height { get; set; }
        bool RegenerateTableSuppressed { get; set; }
        void SetText(double arg0, int arg1, object arg2);
        void SetTextHeight(int arg0, int arg1);
    }
    public partial interface AcadTableStyle
    {
            int BitFlags { get; set; }
        string Description { get; set; }
        object FlowDirection { get; set; }
        int HorzCellMargin { get; set; }
        string Name { get; set; }
        void SetAlignment(int arg0, object acMiddleCenter);
        void SetTextStyle(int arg0, string arg1);
        int VertCellMargin { get; set; }
    }
    public partial interface AcadText
    {
            bool Alignment { get; set; }
        void Delete();
        string Handle { get; set; }
        double InsertionPoint(int arg0);
        void Move(object textAlignmentPoint, double[] newLocation);
        double Rotation { get; set; }
        double TextAlignmentPoint(int arg0);
        string TextString { get; set; }
            string Layer { get; set; }
    }
    public partial interface AcadTextStyle
    {
            string FontFile { get; set; }
        int Height { get; set; }
        int Width { get; set; }
    }
    public enum AcAlignment
    {
            acAlignmentBottomCenter,
    }
    public enum AcAngleUnits
    {
            acDegreeMinuteSeconds,
    }
    public enum AcCellAlignment
    {
            acMiddleCenter,
        acTopLeft,
    }
    public enum AcExtendOption
    {
            acExtendNone,
    }
    public enum AcSelect
    {
            acSelectionSetAll,
    }
    public enum AcTableDirection
    {
            acTableTopToBottom,
    }
}
