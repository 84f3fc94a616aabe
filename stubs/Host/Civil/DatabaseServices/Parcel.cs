// Host stand-in: Autodesk.Civil.DatabaseServices.Parcel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Parcel : Entity
    {
        public double Area { get; set; }
        public string Name() { throw new NotImplementedException(); }
    }
}
