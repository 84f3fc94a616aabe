// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceElevationLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class SurfaceElevationLabel : Label
    {
        public double AnchorMarkerRotationAngle { get; set; }
        public object AnchorMarkerStyleId { get; set; }
        public bool CanRotate { get; set; }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.DatabaseServices.ObjectId styleId, object location) { throw new NotImplementedException(); }
        public bool Dragged { get; set; }
        public object DraggedOffset { get; set; }
        public object FeatureId { get; set; }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetAvailableSurfaceElevationLabelIds(Autodesk.AutoCAD.DatabaseServices.ObjectId surfaceLabelStyleId) { throw new NotImplementedException(); }
        public object GetRXClass() { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetTextComponentIds() { throw new NotImplementedException(); }
        public bool IsTextComponentOverriden(Autodesk.AutoCAD.DatabaseServices.ObjectId contentId) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d LabelLocation { get; set; }
        public object LinetypeId { get; set; }
        public object Location { get; set; }
        public object Pinned { get; set; }
        public object Reversed { get; set; }
        public double RotationAngle { get; set; }
        public void SetTextComponentOverride(Autodesk.AutoCAD.DatabaseServices.ObjectId contentId, object value) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
        public object StyleName { get; set; }
    }
}
