// Host stand-in: Autodesk.Civil.DatabaseServices.ICommonLabel, part of the civil add-on: what every label has.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial interface ICommonLabel
    {
        AnchorInfo AnchorInfo { get; }
        Autodesk.AutoCAD.DatabaseServices.ObjectId GetReferenceTextTarget(Autodesk.AutoCAD.DatabaseServices.ObjectId componentId);
        Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetTextComponentIds();
    }
}
