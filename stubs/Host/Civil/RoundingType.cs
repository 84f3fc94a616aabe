// Host stand-in: Autodesk.Civil.RoundingType, part of the civil add-on: how a displayed value is rounded.
namespace Autodesk.Civil
{
    public enum RoundingType
    {
        RoundNormal,
        RoundUp,
        Truncate,
    }
}
