// Host stand-in: Autodesk.Civil.DatabaseServices.PartFamily, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PartFamily : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
        public object Domain { get; set; }
        public string Name { get; set; }
        public double PartSizeCount { get; set; }
    }
}
