// Host stand-in: Autodesk.Civil.DatabaseServices.PressurePipe, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PressurePipe : Entity
    {
        public double Bulge { get; set; }
        public object Description { get; set; }
        public double EndElevation { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId EndPartId { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d EndPoint { get; set; }
        public System.Collections.IEnumerable GetVerticalSegments { get; set; }
        public bool HasVerticalSegments { get; set; }
        public double InnerDiameter { get; set; }
        public void IntersectWith(Autodesk.AutoCAD.DatabaseServices.Line locLine, object extendArgument, Autodesk.AutoCAD.Geometry.Point3dCollection collectionOfIntersectionPts, System.IntPtr zero, System.IntPtr zero4) { throw new NotImplementedException(); }
        public bool IsCurvePipe(Autodesk.AutoCAD.Geometry.Point3d arcPt) { throw new NotImplementedException(); }
        public object Material { get; set; }
        public string Name() { throw new NotImplementedException(); }
        public object NetworkName { get; set; }
        public object OuterDiameter { get; set; }
        public object PartDescription { get; set; }
        public object Slope { get; set; }
        public double StartElevation { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StartPartId { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d StartPoint { get; set; }
        public object StyleName { get; set; }
        public object WallThickness { get; set; }
    }
}
