// Host stand-in: OSGeo.MapGuide.MgCoordinate, part of the map add-on's coordinate systems.
using System;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinate
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }
}
