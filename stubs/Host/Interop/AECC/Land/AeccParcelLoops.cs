// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelLoops, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelLoops : System.Collections.IEnumerable
    {
    }
}
