// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointGroups, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointGroups : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccPointGroup Add(string pointGroupName);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointGroup this[double iI] { get; }
    }
}
