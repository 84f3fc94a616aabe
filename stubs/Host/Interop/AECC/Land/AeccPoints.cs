// Host stand-in: Autodesk.AECC.Interop.Land.AeccPoints, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPoints
    {
        Autodesk.AECC.Interop.Land.AeccPoint Add(double[] coord);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccPoint Find(int ptNum);
        Autodesk.AECC.Interop.Land.AeccPoint this[object i] { get; }
    }
}
