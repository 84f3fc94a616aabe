// Host stand-in: Autodesk.Civil.DatabaseServices.PartSubEntityType, part of the civil add-on: the shape of a pipe's path.
namespace Autodesk.Civil.DatabaseServices
{
    public enum PartSubEntityType
    {
        Line,
        Curve,
    }
}
