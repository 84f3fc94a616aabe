// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileStyles : System.Collections.IEnumerable
    {
    }
}
