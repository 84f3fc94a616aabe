// Host stand-in: Autodesk.Civil.DatabaseServices.StationElevationLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class StationElevationLabel : Label
    {
        public static object Create(Autodesk.AutoCAD.DatabaseServices.ObjectId objectId, Autodesk.AutoCAD.DatabaseServices.ObjectId labelBVCStyleObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId labelBVCMarkerStyleObjId, double sta, object eleLoc) { throw new NotImplementedException(); }
    }
}
