// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLinesCol, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLinesCol
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLines this[int j] { get; }
    }
}
