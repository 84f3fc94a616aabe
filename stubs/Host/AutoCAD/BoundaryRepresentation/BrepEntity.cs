// Host stand-in: Autodesk.AutoCAD.BoundaryRepresentation.BrepEntity, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.BoundaryRepresentation
{
    public partial class BrepEntity
    {
    }
}
