// Host stand-in: Autodesk.AutoCAD.DatabaseServices.GraphNode, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class GraphNode
    {
        public double NumOut { get; set; }
        public object Out(object i) { throw new NotImplementedException(); }
    }
}
