// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileView, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfileView : Entity
    {
        public object AlignmentId { get; set; }
        public object Bands { get; set; }
        public void FindXYAtStationAndElevation(double station, double elevation, double x, double y) { throw new NotImplementedException(); }
        public System.Collections.IEnumerable GraphOverrides { get; set; }
        public object StyleId { get; set; }
    }
}
