// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Polyline2d, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AcDb2dPolyline", "POLYLINE")]
    public partial class Polyline2d : Entity, System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
        public double Area { get; set; }
    }
}
