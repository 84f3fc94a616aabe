// Host stand-in: Autodesk.AutoCAD.DatabaseServices.XrefGraph, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class XrefGraph
    {
        public Autodesk.AutoCAD.DatabaseServices.GraphNode RootNode { get; set; }
    }
}
