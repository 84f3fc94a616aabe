// Host stand-in: Autodesk.Civil.SignType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
    public enum SignType
    {
        SignNegativeParens,
        SignPlusNegative,
        SignPositiveParens,
    }
}
