// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructureStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructureStyle
    {
        void Delete();
        string Name { get; set; }
    }
}
