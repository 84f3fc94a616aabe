// Host stand-in: Autodesk.Civil.DatabaseServices.Pipe, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Pipe : Part
    {
        public void AddToProfileView(Autodesk.AutoCAD.DatabaseServices.ObjectId profViewId) { throw new NotImplementedException(); }
        public void AdjustEndpoint(Autodesk.Civil.DatabaseServices.ConnectorPositionType pipeEnd, Autodesk.Civil.DatabaseServices.PipeEndLocation locationPt, double subtractPoint) { throw new NotImplementedException(); }
        public void ApplyRules() { throw new NotImplementedException(); }
        public void ConnectToStructure(object end, Autodesk.AutoCAD.DatabaseServices.ObjectId breakStructObjId, bool arg2) { throw new NotImplementedException(); }
        public void Disconnect(object end) { throw new NotImplementedException(); }
        public double EndParam { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d EndPoint { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId EndStructureId { get; set; }
        public object FlowDirectionMethod { get; set; }
        public double FlowRate { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d GetClosestPointTo(Autodesk.AutoCAD.Geometry.Point3d pt) { throw new NotImplementedException(); }
        public double GetParamAtPoint(Autodesk.AutoCAD.Geometry.Point3d closestPointToWall) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d GetPointAtParam(object existingPipeStrtR) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetProfileViewsDisplayingMe() { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Vector3d GetSecondDerivative(double currentStation) { throw new NotImplementedException(); }
        public double InnerDiameterOrWidth { get; set; }
        public double InnerHeight { get; set; }
        public object Length3DCenterToCenter { get; set; }
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId NetworkId { get; set; }
        public object NetworkName { get; set; }
        public double OuterDiameterOrWidth { get; set; }
        public Autodesk.Civil.DatabaseServices.PartDataRecord PartData { get; set; }
        public double Radius { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId RefSurfaceId { get; set; }
        public object RuleSetStyleId { get; set; }
        public double StartParam { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d StartPoint { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StartStructureId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
        public object SubEntityType { get; set; }
        public void SwapPartFamilyAndSize(Autodesk.AutoCAD.DatabaseServices.ObjectId familyObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId objId) { throw new NotImplementedException(); }
    }
}
