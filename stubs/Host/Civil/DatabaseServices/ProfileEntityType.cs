// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileEntityType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum ProfileEntityType
    {
        Circular,
        ParabolaAsymmetric,
        ParabolaSymmetric,
        Tangent,
    }
}
