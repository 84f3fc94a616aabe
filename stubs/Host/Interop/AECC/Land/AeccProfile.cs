// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfile, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfile
    {
        Autodesk.AECC.Interop.Land.AeccAlignment Alignment { get; set; }
        void Delete();
        object DisplayName { get; set; }
        double ElevationAt(double dStation);
        double EndingStation { get; set; }
        object Entities { get; set; }
        string Handle { get; set; }
        string Name { get; set; }
        object PVIs { get; set; }
        double StartingStation { get; set; }
        object Style { get; set; }
        object StyleName { get; set; }
        object Type { get; set; }
        void Update();
    }
}
