// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Polyline2d, part of the CAD host.
using System;
using System.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AcDb2dPolyline", "POLYLINE")]
    public partial class Polyline2d : Entity, System.Collections.IEnumerable
    {
        /// <summary>Its vertices: the Vertex2d objects it owns, in handle order.</summary>
        public System.Collections.IEnumerator GetEnumerator() => Database.OwnedBy(ObjectId).OfType<Vertex2d>().Select(v => v.ObjectId).GetEnumerator();
        public double Area { get; set; }
    }
}
