// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType, part of the civil add-on.
namespace Autodesk.Civil.DatabaseServices
{
    public enum SurfaceSlopeLabelType
    {
        OnePoint,
        TwoPoint,
    }
}
