// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccBaselines, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccBaselines : System.Collections.IEnumerable
    {
        double Count { get; }
        Autodesk.AECC.Interop.Roadway.AeccBaseline this[int i] { get; }
    }
}
