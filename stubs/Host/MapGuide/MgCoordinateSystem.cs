// Host stand-in: OSGeo.MapGuide.MgCoordinateSystem, part of the map add-on's coordinate systems: one system, as
// ProjNET describes it.
using System;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystem
    {
        internal MgCoordinateSystem(ProjNet.CoordinateSystems.CoordinateSystem cs) { System = cs; }
        internal ProjNet.CoordinateSystems.CoordinateSystem System { get; }
    }
}
