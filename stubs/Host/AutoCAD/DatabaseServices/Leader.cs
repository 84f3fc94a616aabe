// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Leader, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Leader : Entity
    {
        public void AppendVertex(Autodesk.AutoCAD.Geometry.Point3d startPoint) { throw new NotImplementedException(); }
    }
}
