// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileView, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileView
    {
        double ElevationMax { get; set; }
        double ElevationMin { get; set; }
        void FindXYAtStationAndElevation(object stationStart, object elevationMin, double @out, double out2);
        void GetBoundingBox(object minObj, object maxObj);
        string Name { get; set; }
        object ObjectID { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignment Parent { get; set; }
        double StationStart { get; set; }
        object Style { get; set; }
        double VerticalScale { get; set; }
    }
}
