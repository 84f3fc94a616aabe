// Host stand-in: Autodesk.Civil.DatabaseServices.PartsList, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PartsList : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetPartFamilyIdsByDomain(object pipe) { throw new NotImplementedException(); }
        public string Name { get; set; }
    }
}
