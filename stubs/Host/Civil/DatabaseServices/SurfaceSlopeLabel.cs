// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class SurfaceSlopeLabel : Label
    {
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.DatabaseServices.ObjectId objectId, Autodesk.AutoCAD.Geometry.Point2d arg1, Autodesk.AutoCAD.Geometry.Point2d arg2 = default) { throw new NotImplementedException(); }
        public object GetRXClass { get; set; }
        public object Location { get; set; }
        public object Location2 { get; set; }
        public object Reversed { get; set; }
        public object SlopeLabelType { get; set; }
        public object StyleName { get; set; }
    }
}
