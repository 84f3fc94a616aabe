// Host stand-in: OSGeo.MapGuide.MgCoordinateSystemFactory, part of the map add-on's coordinate systems.
using System;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystemFactory
    {
        public OSGeo.MapGuide.MgCoordinateSystem Create(string arg0) { throw new NotImplementedException(); }
        public OSGeo.MapGuide.MgCoordinateSystem CreateFromCode(string picCode) { throw new NotImplementedException(); }
        public OSGeo.MapGuide.MgCoordinateSystemTransform GetTransform(OSGeo.MapGuide.MgCoordinateSystem _destinationCs, OSGeo.MapGuide.MgCoordinateSystem _civilCs) { throw new NotImplementedException(); }
    }
}
