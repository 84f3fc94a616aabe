using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadApplication
    {
            Autodesk.AutoCAD.Interop.AcadDocument ActiveDocument { get; set; }
        object GetInterfaceObject(string aeccAppProgId);
        string Version { get; set; }
        void ZoomWindow(object corner1, object corner2);
    }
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
        object SelectionSets(string arg0);
        object Settings { get; set; }
        object TextStyles { get; set; }
        object Utility { get; set; }
            string Path { get; set; }
        void SendCommand(string cmd);
    }
    public partial interface AcadSelectionSet : System.Collections.IEnumerable
    {
            void AddItems(Autodesk.AutoCAD.Interop.Common.AcadEntity[] ents);
        double Count { get; set; }
        object this[int i] { get; }
        void Select(object acSelectionSetAll, object arg1, object arg2, short[] dxfCodes, object[] dxfData);
        void SelectOnScreen(short[] nT, object[] vD);
            void Select(Autodesk.AutoCAD.Interop.Common.AcSelect arg0, short[] dxfCodes, object[] dxfData);
    }
    public partial interface AcadUtility
    {
            double AngleFromXAxis(double[] tP, double[] fP);
        double[] PolarPoint(double[] tP, double angle, double leaderStartEnd);
    }
    public partial interface IAcadApplication
    {
            Autodesk.AECC.Interop.UiLand.IAeccApplication GetInterfaceObject(string m_sAeccAppProgId);
        string Version { get; set; }
    }
    public partial interface IAcadDocument
    {
            object Database { get; set; }
    }
}
