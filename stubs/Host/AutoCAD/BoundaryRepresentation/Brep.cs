// Host stand-in: Autodesk.AutoCAD.BoundaryRepresentation.Brep, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.BoundaryRepresentation
{
    public partial class Brep : IDisposable
    {
        public void Dispose() { }
        /// <summary>
        /// Always throws here; AutoCAD builds the region's boundary representation.
        /// </summary>
        public Brep(Autodesk.AutoCAD.DatabaseServices.Region acRegion) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.BoundaryRepresentation.BrepEntity GetPointContainment(Autodesk.AutoCAD.Geometry.Point3d pt3d, Autodesk.AutoCAD.BoundaryRepresentation.PointContainment ptContainment) { throw new NotImplementedException(); }
    }
}
