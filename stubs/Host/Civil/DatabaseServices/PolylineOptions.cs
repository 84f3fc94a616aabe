// Host stand-in: Autodesk.Civil.DatabaseServices.PolylineOptions, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PolylineOptions
    {
        public bool AddCurvesBetweenTangents { get; set; }
        public bool EraseExistingEntities { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId PlineId { get; set; }
    }
}
