// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Region, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Region : Entity
    {
        public double Area { get; set; }
        public void BooleanOperation(object operation, Autodesk.AutoCAD.DatabaseServices.Region region2) { throw new NotImplementedException(); }
        public object Clone { get; set; }
        /// <summary>
        /// This throws here, where the host builds regions from curves.
        /// </summary>
        public static object CreateFromCurves(Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbObjects) { throw new NotImplementedException(); }
    }
}
