// Host stand-in: OSGeo.MapGuide.MgCoordinateSystemFactory, part of the map add-on's coordinate systems. Systems by
// code: "LL84" (longitude/latitude on WGS84) and "UTM84-<zone>N|S" (WGS84 UTM zones); the projections are those
// of the ProjNET package.
using System;
using System.Text.RegularExpressions;
using ProjNet.CoordinateSystems;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystemFactory
    {
        public MgCoordinateSystem Create(string code) => CreateFromCode(code);
        public MgCoordinateSystem CreateFromCode(string code)
        {
            if (string.Equals(code, "LL84", StringComparison.OrdinalIgnoreCase)) return new MgCoordinateSystem(GeographicCoordinateSystem.WGS84);
            var m = Regex.Match(code ?? "", @"^UTM84-(\d{1,2})([NS])$", RegexOptions.IgnoreCase);
            if (m.Success && int.Parse(m.Groups[1].Value) >= 1 && int.Parse(m.Groups[1].Value) <= 60)
                return new MgCoordinateSystem(ProjectedCoordinateSystem.WGS84_UTM(int.Parse(m.Groups[1].Value), m.Groups[2].Value.ToUpperInvariant() == "N"));
            throw new ArgumentException("unknown coordinate system code \"" + code + "\"");
        }
        public MgCoordinateSystemTransform GetTransform(MgCoordinateSystem source, MgCoordinateSystem target) => new MgCoordinateSystemTransform(source, target);
    }
}
