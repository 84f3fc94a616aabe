// Host stand-in: Autodesk.AutoCAD.DatabaseServices.XrefGraphNode, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class XrefGraphNode : GraphNode
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId BlockTableRecordId { get; set; }
        public object Database { get; set; }
        public string Name { get; set; }
        public object XrefStatus { get; set; }
    }
}
