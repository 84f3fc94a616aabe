// Host stand-in: Autodesk.AutoCAD.DatabaseServices.RasterImage, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class RasterImage : Entity
    {
        /// <summary>
        /// This throws here, where the host links the image to its definition.
        /// </summary>
        public void AssociateRasterDef(Autodesk.AutoCAD.DatabaseServices.RasterImageDef acRasterDef) { throw new NotImplementedException(); }
        public static void EnableReactors(bool enable) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ImageDefId { get; set; }
        public Autodesk.AutoCAD.Geometry.CoordinateSystem3d Orientation { get; set; }
        public bool ShowImage { get; set; }
    }
}
