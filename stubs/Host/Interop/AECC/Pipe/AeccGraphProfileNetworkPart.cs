// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccGraphProfileNetworkPart
    {
        void GetBoundingBox(object q_startPoint, object q_endPoint);
        object Handle { get; set; }
        object Name { get; set; }
    }
}
