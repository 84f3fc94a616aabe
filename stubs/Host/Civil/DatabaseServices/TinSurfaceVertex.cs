// Host stand-in: Autodesk.Civil.DatabaseServices.TinSurfaceVertex, part of the civil add-on: a vertex of a TIN
// surface.
using System;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class TinSurfaceVertex
    {
        internal TinSurfaceVertex(Point3d location) { Location = location; }
        public Point3d Location { get; }
    }
}
