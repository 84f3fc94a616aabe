// Host stand-in: Autodesk.AutoCAD.Interop.IAcadDocument, part of the CAD host's COM automation; served by
// StandIn.ComDocument.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IAcadDocument
    {
        object Database { get; }
    }
}
