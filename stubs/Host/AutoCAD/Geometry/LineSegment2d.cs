// Host stand-in: Autodesk.AutoCAD.Geometry.LineSegment2d, part of the CAD host: a plane line segment.
using System;

namespace Autodesk.AutoCAD.Geometry
{
    public partial class LineSegment2d
    {
        public LineSegment2d(Point2d start, Point2d end) { StartPoint = start; EndPoint = end; }
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public Point2d MidPoint => new Point2d((StartPoint.X + EndPoint.X) / 2, (StartPoint.Y + EndPoint.Y) / 2);
    }
}
