// Host stand-in: Autodesk.Civil.DatabaseServices.CogoPointCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CogoPointCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId GetPointByPointNumber(uint pNum) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Add(Autodesk.AutoCAD.Geometry.Point3d arg0, string description, bool arg2) { throw new NotImplementedException(); }
    }
}
