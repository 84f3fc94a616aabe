// Host stand-in: Autodesk.AutoCAD.BoundaryRepresentation.PointContainment, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.BoundaryRepresentation
{
    public enum PointContainment
    {
        Outside,
    }
}
