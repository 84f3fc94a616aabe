// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileEntity, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfileEntity
    {
        public double EndStation { get; set; }
        public object EntityAfter { get; set; }
        public object EntityId { get; set; }
        public object EntityType { get; set; }
        public double StartStation { get; set; }
    }
}
