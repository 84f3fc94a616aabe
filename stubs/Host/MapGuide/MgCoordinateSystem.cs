// Host stand-in: OSGeo.MapGuide.MgCoordinateSystem, part of the map add-on's coordinate systems.
using System;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystem
    {
    }
}
