// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoint, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLinePoint
    {
        double Station { get; }
        double[] XYZ { get; }
    }
}
