// Host stand-in: Autodesk.Civil.DatabaseServices.PressureFitting, part of the civil add-on: a fitting (elbow, tee...)
// of a pressure network at a point.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbPressureFitting", "AECC_PRESSURE_FITTING")]
    public partial class PressureFitting : PressurePart
    {
        public Point3d Location { get; set; }
        public Point3d Position => Location;
        protected override IEnumerable<Point3d> Points() { yield return Location; }
        public override void TransformBy(Matrix3d m) { Location = m.Transform(Location); }
    }
}
