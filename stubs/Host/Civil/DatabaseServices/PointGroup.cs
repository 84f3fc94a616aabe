// Host stand-in: Autodesk.Civil.DatabaseServices.PointGroup, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PointGroup : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public object GetPointNumbers { get; set; }
        public void SetQuery(Autodesk.Civil.DatabaseServices.StandardPointGroupQuery cpq) { throw new NotImplementedException(); }
        public void Update() { throw new NotImplementedException(); }
    }
}
