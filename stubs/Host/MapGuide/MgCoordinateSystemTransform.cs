// Host stand-in: OSGeo.MapGuide.MgCoordinateSystemTransform, part of the map add-on's coordinate systems: the
// conversion of x, y from one system to another (ProjNET); z passes through.
using System;
using ProjNet.CoordinateSystems.Transformations;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystemTransform
    {
        private readonly MathTransform math;
        internal MgCoordinateSystemTransform(MgCoordinateSystem source, MgCoordinateSystem target) =>
            math = new CoordinateTransformationFactory().CreateFromCoordinateSystems(source.System, target.System).MathTransform;
        public MgCoordinate Transform(double x, double y, double z = default)
        {
            var t = math.Transform(new[] { x, y });
            return new MgCoordinate { X = t[0], Y = t[1], Z = z };
        }
    }
}
