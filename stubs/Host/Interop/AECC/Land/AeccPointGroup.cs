// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointGroup, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointGroup
    {
        string Name { get; set; }
        object Points();
        object QueryBuilder { get; set; }
        object PointLabelStyle { get; set; }
        object PointStyle { get; set; }
    }
}
