// Host stand-in: Autodesk.Civil.DatabaseServices.VerticalCurveType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum VerticalCurveType
    {
        Crest,
        Sag,
    }
}
