// Host stand-in: Autodesk.Civil.DatabaseServices.PartType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum PartType
    {
        NullStructure,
        Pipe,
        StormInletOutletStructure,
        StormJunctionStructure,
        StructNull,
    }
}
