// Host stand-in: Autodesk.AutoCAD.DatabaseServices.XrefGraph, part of the CAD host: the drawings a drawing
// references, as a tree below the drawing itself (see Database.Xrefs.cs).
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class XrefGraph
    {
        internal XrefGraph(GraphNode root) { RootNode = root; }
        public GraphNode RootNode { get; }
    }
}
