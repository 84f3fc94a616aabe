// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccBaseline, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Baseline.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccBaseline
    {
        object EndStation { get; }
        double[] GetSortedStations();
        Autodesk.AECC.Interop.Roadway.AeccBaselineFeatureLines MainBaselineFeatureLines { get; }
        /// <summary>The baseline's profile (an AeccProfile).</summary>
        object Profile { get; }
        object StartStation { get; }
    }
}
