// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoints, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLinePoints : System.Collections.IEnumerable
    {
        double Count { get; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoint this[int i] { get; }
    }
}
