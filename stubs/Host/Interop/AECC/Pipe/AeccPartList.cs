// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartList, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartList
    {
        object Application { get; set; }
        double Count { get; set; }
        object CreatedBy { get; set; }
        object Description { get; set; }
        object Document { get; set; }
        object Handle { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartFamily this[object x] { get; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
    }
}
