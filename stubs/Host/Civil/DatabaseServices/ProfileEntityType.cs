// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileEntityType, part of the civil add-on: the kinds of profile
// entities (the plug-in compares the curve kinds by their values 258 to 260).
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum ProfileEntityType
    {
        Tangent = 257,
        Circular = 258,
        ParabolaSymmetric = 259,
        ParabolaAsymmetric = 260,
    }
}
