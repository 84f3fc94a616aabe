// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfile, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Profile.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfile
    {
        Autodesk.AECC.Interop.Land.AeccAlignment Alignment { get; }
        void Delete();
        object DisplayName { get; }
        double ElevationAt(double station);
        double EndingStation { get; }
        /// <summary>The tangents and curves (Count, FirstEntity, LastEntity, EntityAtId).</summary>
        object Entities { get; }
        string Handle { get; }
        string Name { get; set; }
        /// <summary>The PVIs (an AeccProfilePVIs).</summary>
        object PVIs { get; }
        double StartingStation { get; }
        object Style { get; set; }
        string StyleName { get; }
        AeccProfileType Type { get; set; }
        void Update();
    }
}
