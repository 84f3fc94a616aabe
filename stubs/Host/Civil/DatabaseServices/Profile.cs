// Host stand-in: Autodesk.Civil.DatabaseServices.Profile, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Profile : Entity
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId AlignmentId { get; set; }
        public object DataSourceId { get; set; }
        public double ElevationAt(object sta14VC) { throw new NotImplementedException(); }
        public double EndingStation { get; set; }
        public object Entities { get; set; }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public System.Collections.IEnumerable PVIs => throw new NotImplementedException("profile PVIs");
        public double StartingStation { get; set; }
    }
}
