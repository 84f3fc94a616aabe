// Host stand-in: Autodesk.Civil.DatabaseServices.ICommonLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial interface ICommonLabel
    {
        object AnchorInfo { get; set; }
        Autodesk.AutoCAD.DatabaseServices.ObjectId GetReferenceTextTarget(Autodesk.AutoCAD.DatabaseServices.ObjectId txt);
        System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetTextComponentIds { get; set; }
    }
}
