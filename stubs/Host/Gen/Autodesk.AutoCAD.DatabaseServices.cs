using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum AnnotativeStates
    {
            False,
    }
    public enum CellAlignment
    {
            MiddleCenter,
    }
    public enum DistanceUnitFormat
    {
            Decimal,
    }
    public partial class GraphNode
    {
            public double NumOut { get; set; }
        public object Out(object i) { throw new NotImplementedException(); }
    }
    public partial class LayerViewportProperties
    {
            public Autodesk.AutoCAD.Colors.Color Color { get; set; }
    }
    public partial class Leader : Entity
    {
            public void AppendVertex(Autodesk.AutoCAD.Geometry.Point3d startPoint) { throw new NotImplementedException(); }
    }
    public partial class Polyline2d : Entity, System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
            public double Area { get; set; }
    }
    public partial class RasterImage : Entity
    {
            public void AssociateRasterDef(Autodesk.AutoCAD.DatabaseServices.RasterImageDef acRasterDef) { throw new NotImplementedException(); }
        public static void EnableReactors(bool arg0) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ImageDefId { get; set; }
        public Autodesk.AutoCAD.Geometry.CoordinateSystem3d Orientation { get; set; }
        public bool ShowImage { get; set; }
    }
    public partial class RasterImageDef : DBObject
    {
            public static object CreateImageDictionary(Autodesk.AutoCAD.DatabaseServices.Database db) { throw new NotImplementedException(); }
        public static object GetImageDictionary(Autodesk.AutoCAD.DatabaseServices.Database db) { throw new NotImplementedException(); }
        public void Load() { throw new NotImplementedException(); }
        public string SourceFileName { get; set; }
    }
    public partial class Region : Entity
    {
            public double Area { get; set; }
        public void BooleanOperation(object boolUnite, Autodesk.AutoCAD.DatabaseServices.Region region2) { throw new NotImplementedException(); }
        public object Clone { get; set; }
        public static object CreateFromCurves(Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbObjects) { throw new NotImplementedException(); }
    }
    public partial class TableStyle : DBObject
    {
            public object HorizontalCellMargin { get; set; }
        public object TextHeight(string arg0) { throw new NotImplementedException(); }
        public object TextStyle(string arg0) { throw new NotImplementedException(); }
    }
    public partial class Vertex2d : Entity
    {
            public Autodesk.AutoCAD.Geometry.Point3d Position { get; set; }
    }
    public partial class XrefGraph
    {
            public Autodesk.AutoCAD.DatabaseServices.GraphNode RootNode { get; set; }
    }
    public partial class XrefGraphNode : GraphNode
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectId BlockTableRecordId { get; set; }
        public object Database { get; set; }
        public string Name { get; set; }
        public object XrefStatus { get; set; }
    }
    public enum XrefStatus
    {
            Resolved,
    }
    public enum BooleanOperationType
    {
            BoolIntersect,
        BoolSubtract,
        BoolUnite,
    }
}
