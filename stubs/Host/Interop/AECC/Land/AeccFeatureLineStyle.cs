// Host stand-in: Autodesk.AECC.Interop.Land.AeccFeatureLineStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccFeatureLineStyle
    {
        string Name { get; set; }
    }
}
