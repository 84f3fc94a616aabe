// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceElevationLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class SurfaceElevationLabel : Label
    {
        public double AnchorMarkerRotationAngle { get; set; }
        public object AnchorMarkerStyleId { get; set; }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.DatabaseServices.ObjectId styleId, object location) { throw new NotImplementedException(); }
        public object DraggedOffset { get; set; }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetAvailableSurfaceElevationLabelIds(Autodesk.AutoCAD.DatabaseServices.ObjectId surfaceLabelStyleId) { throw new NotImplementedException(); }
        public object GetRXClass() { throw new NotImplementedException(); }
        public object LinetypeId { get; set; }
        public object Location { get; set; }
        public object Pinned { get; set; }
        public object Reversed { get; set; }
        public object StyleName { get; set; }
    }
}
