// Host stand-in: Autodesk.Civil.DatabaseServices.ParcelSegment, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ParcelSegment : Entity
    {
        public void Explode(Autodesk.AutoCAD.DatabaseServices.DBObjectCollection objColl) { throw new NotImplementedException(); }
    }
}
