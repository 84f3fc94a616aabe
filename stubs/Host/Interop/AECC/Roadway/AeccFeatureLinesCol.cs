// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLinesCol, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLinesCol : System.Collections.IEnumerable
    {
        double Count { get; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLines this[int i] { get; }
    }
}
