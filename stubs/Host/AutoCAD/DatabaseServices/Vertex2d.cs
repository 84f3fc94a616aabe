// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Vertex2d, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    [OwnedBy(typeof(Polyline2d))]
    public partial class Vertex2d : Entity
    {
        public Autodesk.AutoCAD.Geometry.Point3d Position { get; set; }
    }
}
