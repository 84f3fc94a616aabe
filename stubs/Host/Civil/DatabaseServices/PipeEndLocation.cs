// Host stand-in: Autodesk.Civil.DatabaseServices.PipeEndLocation, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum PipeEndLocation
    {
        Center,
        Inside,
        OuterCrown,
        Outside,
    }
}
