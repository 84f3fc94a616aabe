// Host stand-in: Autodesk.Civil.DatabaseServices.Entity, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Entity : Autodesk.AutoCAD.DatabaseServices.Entity
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
    }
}
