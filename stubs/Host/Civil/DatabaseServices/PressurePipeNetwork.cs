// Host stand-in: Autodesk.Civil.DatabaseServices.PressurePipeNetwork, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PressurePipeNetwork : Entity
    {
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetPipeIds { get; set; }
        public string Name { get; set; }
    }
}
