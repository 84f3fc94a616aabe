// Host stand-in: Autodesk.Civil.DatabaseServices.Structure, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Structure : Part
    {
        public void ApplyRules() { throw new NotImplementedException(); }
        public object BoundingShape { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ConnectedPipe(object i) { throw new NotImplementedException(); }
        public double ConnectedPipesCount { get; set; }
        public object InnerDiameterOrWidth { get; set; }
        public bool IsConnectedPipeFlowingIn(object i) { throw new NotImplementedException(); }
        public bool IsConnectedPipeFlowingOut(object i) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d Location { get; set; }
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId NetworkId { get; set; }
        public string NetworkName { get; set; }
        public Autodesk.Civil.DatabaseServices.PartDataRecord PartData { get; set; }
        public object PartType { get; set; }
        public object RefAlignmentId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId RefSurfaceId { get; set; }
        public double RimElevation { get; set; }
        public object RuleSetStyleId { get; set; }
        public object StyleId { get; set; }
        public double SumpElevation { get; set; }
        public void SwapPartFamilyAndSize(Autodesk.AutoCAD.DatabaseServices.ObjectId familyObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId objId) { throw new NotImplementedException(); }
        public double InnerLength { get; set; }
    }
}
