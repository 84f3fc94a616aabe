// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelStatistics, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelStatistics
    {
        double Area { get; }
        double Perimeter { get; }
    }
}
