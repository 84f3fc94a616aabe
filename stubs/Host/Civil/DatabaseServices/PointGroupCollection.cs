// Host stand-in: Autodesk.Civil.DatabaseServices.PointGroupCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PointGroupCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Add(string ptGroupName) { throw new NotImplementedException(); }
        public bool Contains(string ptGroupName) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Item(string ptGroupName) { throw new NotImplementedException(); }
    }
}
