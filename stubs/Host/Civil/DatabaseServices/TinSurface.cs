// Host stand-in: Autodesk.Civil.DatabaseServices.TinSurface, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbSurfaceTin", "AECC_TIN_SURFACE")]
    public partial class TinSurface : Surface
    {
        public void AddVertices(Autodesk.AutoCAD.Geometry.Point3dCollection pts3DCollection) { throw new NotImplementedException(); }
        public static object Create(string arg0, object first) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ExtractBorder(object plan) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ExtractContoursAt(double currElev) { throw new NotImplementedException(); }
        public double FindElevationAtXY(object x, object y) { throw new NotImplementedException(); }
        public object GetVerticesInsidePolylines(Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection boundaryLines2) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3dCollection SampleElevations(Autodesk.AutoCAD.DatabaseServices.ObjectId objectId) { throw new NotImplementedException(); }
    }
}
