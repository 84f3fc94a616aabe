// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileViewStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileViewStyle
    {
        string Name { get; set; }
    }
}
