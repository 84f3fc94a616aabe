// Host stand-in: Autodesk.Civil.DatabaseServices.PartSubEntityType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum PartSubEntityType
    {
        Curve,
    }
}
