// Host stand-in: OSGeo.MapGuide.MgCoordinateSystemTransform, part of the map add-on's coordinate systems.
using System;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystemTransform
    {
        public OSGeo.MapGuide.MgCoordinate Transform(double x, double y, double z = default) { throw new NotImplementedException(); }
    }
}
