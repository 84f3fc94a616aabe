// Host stand-in: Autodesk.Civil.DatabaseServices.CogoPoint's COM automation face as the relationship code writes
// it: a change of position or elevation through automation is reported to the database as the host does.
using Autodesk.AECC.Interop.Land;

namespace Autodesk.AECC.Interop.Land
{
    /// <summary>A new automation point (New AeccPoint) is a point not yet in a drawing.</summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("5A1E3C2B-7D64-4F0E-9B8A-2C6D1E7F3A01"), System.Runtime.InteropServices.CoClass(typeof(Autodesk.Civil.DatabaseServices.CogoPoint))]
    public partial interface AeccPoint { }
}

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CogoPoint
    {
        double AeccPoint.Easting { get => Easting; set => ComWrite(() => Easting = value); }
        double AeccPoint.Northing { get => Northing; set => ComWrite(() => Northing = value); }
        double AeccPoint.Elevation { get => Elevation; set => ComWrite(() => Elevation = value); }
    }
}
