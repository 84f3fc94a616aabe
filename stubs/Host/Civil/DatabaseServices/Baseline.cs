// Host stand-in: Autodesk.Civil.DatabaseServices.Baseline, part of the civil add-on: a corridor baseline along an
// alignment (stations, offsets) and a profile; its regions are the BaselineRegion objects it owns.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Roadway;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [OwnedBy(typeof(Corridor))]
    public partial class Baseline : DBObject, AeccBaseline
    {
        public ObjectId AlignmentId { get; set; }
        public ObjectId ProfileId { get; set; }
        public IEnumerable<BaselineRegion> BaselineRegions => Database.OwnedBy(ObjectId).OfType<BaselineRegion>().ToList();
        internal List<AppliedAssembly> Assemblies => BaselineRegions.SelectMany(r => r.AppliedAssemblies).OrderBy(a => a.Station).ToList();

        /// <summary>The drawing point of a station, offset (right positive) and elevation along the baseline.</summary>
        public Point3d StationOffsetElevationToXYZ(Point3d soe)
        {
            var al = (Alignment)AlignmentId.GetObject(OpenMode.ForRead);
            var p = al.PointAt(soe.X, soe.Y);
            return new Point3d(p.X, p.Y, soe.Z);
        }

        /// <summary>
        /// The feature lines: per point code, one line for each place the code takes in the assemblies (counted from the
        /// left), joining that point from station to station.
        /// </summary>
        internal List<StandIn.ComCorridorFeatureLines> FeatureLineGroups()
        {
            var groups = new List<StandIn.ComCorridorFeatureLines>();
            var asm = Assemblies;
            var codes = asm.SelectMany(a => a.Calculated().SelectMany(p => p.CorridorCodes)).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            foreach (var code in codes)
            {
                var lines = new List<StandIn.ComCorridorFeatureLine>();
                for (int k = 0; ; k++)
                {
                    var pts = new List<StandIn.ComCorridorFeatureLinePoint>();
                    foreach (var a in asm)
                    {
                        var onCode = a.GetPointsByCode(code).OrderBy(p => p.StationOffsetElevationToBaseline.Y).ToList();
                        if (k < onCode.Count) pts.Add(new StandIn.ComCorridorFeatureLinePoint(a.Station, StationOffsetElevationToXYZ(onCode[k].StationOffsetElevationToBaseline)));
                    }
                    if (pts.Count == 0) break;
                    lines.Add(new StandIn.ComCorridorFeatureLine(code, pts));
                }
                groups.Add(new StandIn.ComCorridorFeatureLines(code, lines));
            }
            return groups;
        }

        // ---------- COM ----------
        object AeccBaseline.Profile => ProfileId.Target;
        object AeccBaseline.StartStation => BaselineRegions.Select(r => r.StartStation).DefaultIfEmpty(0).Min();
        object AeccBaseline.EndStation => BaselineRegions.Select(r => r.EndStation).DefaultIfEmpty(0).Max();
        double[] AeccBaseline.GetSortedStations() => Assemblies.Select(a => a.Station).Distinct().OrderBy(s => s).ToArray();
        AeccBaselineFeatureLines AeccBaseline.MainBaselineFeatureLines => new StandIn.ComBaselineFeatureLines(FeatureLineGroups());
    }

    /// <summary>A region of a baseline, from StartStation to EndStation; its applied assemblies are the objects it owns.</summary>
    [OwnedBy(typeof(Baseline))]
    public partial class BaselineRegion : DBObject
    {
        public string Name { get; set; } = "";
        public double StartStation { get; set; }
        public double EndStation { get; set; }
        public IEnumerable<AppliedAssembly> AppliedAssemblies => Database.OwnedBy(ObjectId).OfType<AppliedAssembly>().OrderBy(a => a.Station).ToList();
    }

    /// <summary>
    /// The assembly applied at a station. Stand-in form: Points lists "CODE[|CODE]:offset,elevation" (offset right
    /// positive); Links lists "CODE[|CODE]:i,j[,k]", i, j, k being positions in Points.
    /// </summary>
    [OwnedBy(typeof(BaselineRegion))]
    public partial class AppliedAssembly : DBObject
    {
        public double Station { get; set; }
        public List<string> Points { get; set; } = new List<string>();
        public List<string> Links { get; set; } = new List<string>();

        internal List<CalculatedPoint> Calculated() => Points.Select(s =>
        {
            var (codes, values) = Split(s);
            return new CalculatedPoint(codes, new Point3d(Station, values[0], values[1]));
        }).ToList();
        private static (string[], double[]) Split(string s)
        {
            var i = s.LastIndexOf(':');
            if (i < 0) throw new FormatException("an applied assembly's entry needs CODE:values, not " + s);
            var codes = s.Substring(0, i).Split('|').Select(c => c.Trim()).Where(c => c.Length > 0).ToArray();
            var values = s.Substring(i + 1).Split(',').Select(v => double.Parse(v, System.Globalization.CultureInfo.InvariantCulture)).ToArray();
            return (codes, values);
        }
        public IEnumerable<CalculatedPoint> GetPointsByCode(string code) => Calculated().Where(p => p.CorridorCodes.Contains(code, StringComparer.OrdinalIgnoreCase)).ToList();
        public IEnumerable<CalculatedLink> GetLinksByCode(string code)
        {
            var pts = Calculated();
            return Links.Select(Split).Where(l => l.Item1.Contains(code, StringComparer.OrdinalIgnoreCase))
                .Select(l => new CalculatedLink(l.Item1, l.Item2.Select(i => pts[(int)i]).ToList())).ToList();
        }
    }

    /// <summary>A point of an applied assembly: its codes and its station, offset and elevation.</summary>
    public partial class CalculatedPoint
    {
        internal CalculatedPoint(string[] codes, Point3d soe) { CorridorCodes = codes; StationOffsetElevationToBaseline = soe; }
        public string[] CorridorCodes { get; }
        public Point3d StationOffsetElevationToBaseline { get; }
    }

    /// <summary>A link of an applied assembly: its codes and its points in order.</summary>
    public partial class CalculatedLink
    {
        internal CalculatedLink(string[] codes, List<CalculatedPoint> points) { CorridorCodes = codes; CalculatedPoints = points; }
        public string[] CorridorCodes { get; }
        public IEnumerable<CalculatedPoint> CalculatedPoints { get; }
    }
}
