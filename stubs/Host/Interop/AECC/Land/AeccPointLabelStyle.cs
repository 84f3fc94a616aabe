// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointLabelStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointLabelStyle
    {
    }
}
