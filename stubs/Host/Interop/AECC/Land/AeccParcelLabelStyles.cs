// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelLabelStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelLabelStyles
    {
        object AreaLabelStyles { get; set; }
    }
}
