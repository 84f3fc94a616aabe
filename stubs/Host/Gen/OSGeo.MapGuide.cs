using System;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinate
    {
            public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }
    public partial class MgCoordinateSystem
    {
    }
    public partial class MgCoordinateSystemFactory
    {
            public OSGeo.MapGuide.MgCoordinateSystem Create(string arg0) { throw new NotImplementedException(); }
        public OSGeo.MapGuide.MgCoordinateSystem CreateFromCode(string picCode) { throw new NotImplementedException(); }
        public OSGeo.MapGuide.MgCoordinateSystemTransform GetTransform(OSGeo.MapGuide.MgCoordinateSystem _destinationCs, OSGeo.MapGuide.MgCoordinateSystem _civilCs) { throw new NotImplementedException(); }
    }
    public partial class MgCoordinateSystemTransform
    {
            public OSGeo.MapGuide.MgCoordinate Transform(double x, double y, double z = default) { throw new NotImplementedException(); }
    }
}
