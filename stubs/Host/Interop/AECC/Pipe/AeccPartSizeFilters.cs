// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartSizeFilters
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter this[object k] { get; }
    }
}
