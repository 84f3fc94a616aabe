// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccBaseline, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccBaseline
    {
        object EndStation { get; set; }
        double[] GetSortedStations();
        Autodesk.AECC.Interop.Roadway.AeccBaselineFeatureLines MainBaselineFeatureLines { get; set; }
        object Profile { get; set; }
        object StartStation { get; set; }
    }
}
