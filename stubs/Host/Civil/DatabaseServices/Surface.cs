// Host stand-in: Autodesk.Civil.DatabaseServices.Surface, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Surface : Entity
    {
        public object FindElevationAtXY(object x, object y) { throw new NotImplementedException(); }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
    }
}
