// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructures, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructures
    {
        Autodesk.AECC.Interop.Pipe.AeccStructure this[string structureName] { get; }
    }
}
