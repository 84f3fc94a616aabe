// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileStyle
    {
        string Name { get; set; }
    }
}
