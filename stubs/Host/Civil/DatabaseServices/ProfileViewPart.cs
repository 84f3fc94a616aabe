// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileViewPart, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfileViewPart : Entity
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ModelPartId { get; set; }
    }
}
