// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum SurfaceSlopeLabelType
    {
        TwoPoint,
    }
}
