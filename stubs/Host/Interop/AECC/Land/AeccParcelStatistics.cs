// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelStatistics, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelStatistics
    {
        object Area { get; set; }
        object Perimeter { get; set; }
    }
}
