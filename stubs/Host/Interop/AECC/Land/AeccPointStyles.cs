// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointStyles, part of the civil add-on's COM automation; the point styles of a drawing (StandIn.ComPointStyles).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointStyles : IAeccPointStyles
    {
    }
}
