// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartSizeFilter
    {
        object Application { get; set; }
        object Document { get; set; }
        object Handle { get; set; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
        object PartDataRecord { get; set; }
    }
}
