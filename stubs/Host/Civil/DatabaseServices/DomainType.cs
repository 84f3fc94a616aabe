// Host stand-in: Autodesk.Civil.DatabaseServices.DomainType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum DomainType
    {
        Pipe,
        Structure,
    }
}
