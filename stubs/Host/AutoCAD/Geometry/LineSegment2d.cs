// Host stand-in: Autodesk.AutoCAD.Geometry.LineSegment2d, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.Geometry
{
    public partial class LineSegment2d
    {
        public LineSegment2d(Autodesk.AutoCAD.Geometry.Point2d startpt, Autodesk.AutoCAD.Geometry.Point2d endpt) { throw new NotImplementedException(); }
        public object MidPoint { get; set; }
    }
}
