// Host stand-in: Autodesk.AECC.Interop.Land.AeccGeoEntityPosition, part of the civil add-on's COM automation: a
// point of an object (a pipe end, a structure's position) whose coordinates can be read and written (an IAeccPoint3d).
namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccGeoEntityPosition : IAeccPoint3d
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
        void GetPoint(out double x, out double y, out double z);
    }
}
