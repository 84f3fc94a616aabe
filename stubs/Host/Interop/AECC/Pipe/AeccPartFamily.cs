// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartFamily, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartFamily
    {
        object Document { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworkDomain Domain { get; set; }
        string Guid { get; set; }
        object Handle { get; set; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
        object SizeFilters { get; set; }
        object Type { get; set; }
    }
}
