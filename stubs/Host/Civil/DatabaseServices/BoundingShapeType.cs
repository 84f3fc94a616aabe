// Host stand-in: Autodesk.Civil.DatabaseServices.BoundingShapeType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum BoundingShapeType
    {
        Box,
        Cylinder,
        Sphere,
        Undefined,
    }
}
