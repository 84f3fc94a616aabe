// Host stand-in: Autodesk.Civil.DatabaseServices.Catchment, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Catchment : Entity
    {
        public object GetAvailableCatchmentLabelIds { get; set; }
        public string Name { get; set; }
    }
}
