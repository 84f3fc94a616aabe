// Host stand-in: Autodesk.Civil.DatabaseServices.PressureFitting, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PressureFitting : Entity
    {
        public object Description { get; set; }
        public object Location { get; set; }
        public object Material { get; set; }
        public object Name() { throw new NotImplementedException(); }
        public object NetworkName { get; set; }
        public object PartDescription { get; set; }
        public object Position { get; set; }
        public object StyleName { get; set; }
    }
}
