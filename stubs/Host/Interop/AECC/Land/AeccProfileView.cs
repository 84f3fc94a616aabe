// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileView, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.ProfileView.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileView
    {
        double ElevationMax { get; set; }
        double ElevationMin { get; set; }
        void FindXYAtStationAndElevation(double station, double elevation, ref double x, ref double y);
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        string Name { get; set; }
        long ObjectID { get; }
        Autodesk.AECC.Interop.Land.AeccAlignment Parent { get; }
        double StationStart { get; set; }
        /// <summary>The view's style (GraphStyle.Direction).</summary>
        object Style { get; }
        double VerticalScale { get; set; }
    }
}
