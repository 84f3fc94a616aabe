// Host stand-in: Autodesk.AutoCAD.DatabaseServices.XrefGraphNode, part of the CAD host: a drawing of an xref
// graph: the host drawing (root) or an attached one, with its block, its own database once resolved, its status.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class XrefGraphNode : GraphNode
    {
        /// <summary>The xref's block in the drawing that attaches it (Null for the root).</summary>
        public ObjectId BlockTableRecordId { get; internal set; }
        /// <summary>The referenced drawing's own database; Nothing while it is not resolved.</summary>
        public Database Database { get; internal set; }
        public string Name { get; internal set; }
        public XrefStatus XrefStatus { get; internal set; }
    }
}
