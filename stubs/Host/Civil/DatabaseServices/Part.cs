// Host stand-in: Autodesk.Civil.DatabaseServices.Part, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Part : Entity
    {
        public void AddToProfileView(Autodesk.AutoCAD.DatabaseServices.ObjectId p) { throw new NotImplementedException(); }
        public object PartData { get; set; }
        public object PartType { get; set; }
    }
}
