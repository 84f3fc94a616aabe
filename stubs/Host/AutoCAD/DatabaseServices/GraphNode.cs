// Host stand-in: Autodesk.AutoCAD.DatabaseServices.GraphNode, part of the CAD host: a node of a graph with the
// nodes it leads to.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class GraphNode
    {
        internal readonly List<GraphNode> outgoing = new List<GraphNode>();
        public int NumOut => outgoing.Count;
        public GraphNode Out(int index) => outgoing[index];
    }
}
