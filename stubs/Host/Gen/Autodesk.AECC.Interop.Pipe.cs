using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccGraphProfileNetworkPart
    {
            void GetBoundingBox(object q_startPoint, object q_endPoint);
        object Handle { get; set; }
        object Name { get; set; }
    }
    public partial interface AeccPartData
    {
    }
    public partial interface AeccPartDataContext
    {
            object aeccDescription { get; set; }
        object aeccDiameter { get; set; }
        object aeccHeight { get; set; }
        object aeccMaterial { get; set; }
        object aeccPartFamilyId { get; set; }
        object aeccWidth { get; set; }
    }
    public partial interface AeccPartDataField
    {
            int Context { get; set; }
        string ContextString { get; set; }
        string Description { get; set; }
        object Index { get; set; }
        string Name { get; set; }
        object RawDataSource { get; set; }
        object RefLookupPosition { get; set; }
        object Tag { get; set; }
        object Type { get; set; }
        string Units { get; set; }
        object Usage { get; set; }
    }
    public partial interface AeccPartDataRecord
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartDataField FindByContext(string context);
        Autodesk.AECC.Interop.Pipe.AeccPartDataField this[object i] { get; }
            void Append(string udpDescription, double count);
        Autodesk.AECC.Interop.Pipe.AeccPartDataField Find(string arg0);
    }
    public partial interface AeccPartFamily
    {
            object Document { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworkDomain Domain { get; set; }
        string Guid { get; set; }
        object Handle { get; set; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
        object SizeFilters { get; set; }
        object Type { get; set; }
    }
    public partial interface AeccPartList
    {
            object Application { get; set; }
        double Count { get; set; }
        object CreatedBy { get; set; }
        object Description { get; set; }
        object Document { get; set; }
        object Handle { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartFamily this[object x] { get; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
    }
    public partial interface AeccPartLists
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartList this[object i] { get; }
    }
    public partial interface AeccPartSizeFilter
    {
            object Application { get; set; }
        object Document { get; set; }
        object Handle { get; set; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
        object PartDataRecord { get; set; }
    }
    public partial interface AeccPartSizeFilters
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter this[object k] { get; }
    }
    public enum AeccPartSubType
    {
            eEndSectionStart,
    }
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
    public partial interface AeccPipeNetwork
    {
            string Name { get; set; }
        object Pipes { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartList ReferencePartList { get; set; }
        object Structures { get; set; }
    }
    public partial interface AeccPipeNetworks : System.Collections.IEnumerable
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetwork this[object j] { get; }
    }
    public partial interface AeccPipes
    {
            Autodesk.AECC.Interop.Pipe.AeccPipe this[int arg0] { get; }
    }
    public partial interface AeccPipeSettingsRoot
    {
            Autodesk.AECC.Interop.Pipe.AeccPartLists PartLists { get; set; }
        object PipeSettings { get; set; }
    }
    public partial interface AeccPipeStyle
    {
            void Delete();
        string Name { get; set; }
    }
    public partial interface AeccPipeStyles
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeStyle this[int i] { get; }
    }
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
    public enum AeccStructurePartType
    {
            aeccPartTypeOutfall,
    }
    public partial interface AeccStructureProfileLabel
    {
            void GetBoundingBox(object ptX, object ptY);
        string Layer { get; set; }
        void Move(double[] arr_label, double[] arr_summpipesDest);
    }
    public partial interface AeccStructures
    {
            Autodesk.AECC.Interop.Pipe.AeccStructure this[string structureName] { get; }
    }
    public partial interface AeccStructureStyle
    {
            void Delete();
        string Name { get; set; }
    }
    public partial interface AeccStructureStyles
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccStructureStyle this[int i] { get; }
    }
    public enum AeccSweptShape
    {
            aeccBox,
        eShapeBox,
    }
    public partial interface IAeccPipe
    {
            string Handle { get; set; }
        string Name { get; set; }
    }
    public partial interface IAeccPipeNetworks
    {
            Autodesk.AECC.Interop.Pipe.AeccPipeNetwork this[int arg0] { get; }
    }
    public enum SizeFilterValueContextType
    {
    }
    public enum AeccPartType
    {
            aeccPipe,
        aeccStructure,
    }
}
