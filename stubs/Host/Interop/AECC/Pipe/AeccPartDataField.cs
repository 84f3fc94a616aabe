// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartDataField, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartDataField
    {
        int Context { get; set; }
        string ContextString { get; set; }
        string Description { get; set; }
        object Index { get; set; }
        string Name { get; set; }
        object RawDataSource { get; set; }
        object RefLookupPosition { get; set; }
        object Tag { get; set; }
        object Type { get; set; }
        string Units { get; set; }
        object Usage { get; set; }
    }
}
