// Host stand-in: Autodesk.Civil.DatabaseServices.PressureAppurtenance, part of the civil add-on: an appurtenance (valve,
// hydrant...) of a pressure network at a point.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbPressureAppurtenance", "AECC_PRESSURE_APPURTENANCE")]
    public partial class PressureAppurtenance : PressurePart
    {
        public Point3d Location { get; set; }
        public Point3d Position => Location;
        protected override IEnumerable<Point3d> Points() { yield return Location; }
        public override void TransformBy(Matrix3d m) { Location = m.Transform(Location); }
    }
}
