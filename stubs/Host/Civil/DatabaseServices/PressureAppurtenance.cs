// Host stand-in: Autodesk.Civil.DatabaseServices.PressureAppurtenance, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PressureAppurtenance : Entity
    {
        public object Description { get; set; }
        public object Location { get; set; }
        public object Name { get; set; }
        public object NetworkName { get; set; }
        public object PartDescription { get; set; }
        public object Position { get; set; }
        public object StyleName { get; set; }
    }
}
