// Host stand-in: Autodesk.AutoCAD.DatabaseServices.RasterImageDef, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class RasterImageDef : DBObject
    {
        public static object CreateImageDictionary(Autodesk.AutoCAD.DatabaseServices.Database db) { throw new NotImplementedException(); }
        public static object GetImageDictionary(Autodesk.AutoCAD.DatabaseServices.Database db) { throw new NotImplementedException(); }
        /// <summary>
        /// This throws here, where the host loads the source image file.
        /// </summary>
        public void Load() { throw new NotImplementedException(); }
        public string SourceFileName { get; set; }
    }
}
