// Host stand-in: the COM automation of corridors (the roadway application and document, baselines, their feature
// line collections, feature lines and feature line points), served by the corridor model.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Roadway;
using Autodesk.AECC.Interop.UiRoadway;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;

namespace StandIn
{
    /// <summary>The roadway application of the civil add-on; its active document is the active drawing's.</summary>
    public sealed class ComRoadwayApplication : IAeccRoadwayApplication
    {
        public static ComRoadwayApplication Instance { get; } = new ComRoadwayApplication();
        public Autodesk.AutoCAD.Interop.AcadDocument ActiveDocument { get => ComApplication.Instance.ActiveDocument; set => ComApplication.Instance.ActiveDocument = value; }
        public Autodesk.AutoCAD.Interop.IAcadApplication Application => ComApplication.Instance;
        public void Init(Autodesk.AutoCAD.Interop.IAcadApplication app) { }
    }

    public partial class ComDocument : AeccRoadwayDocument
    {
        /// <summary>The corridors of the drawing.</summary>
        public IEnumerable<AeccCorridor> Corridors => Document.Database.Live<Corridor>().Cast<AeccCorridor>().ToList();
    }

    public sealed class ComBaselines : ComList<AeccBaseline>, AeccBaselines
    {
        internal ComBaselines(IEnumerable<Baseline> l) : base(l) { }
        public new double Count => base.Count;
        public AeccBaseline this[int i] => Find(i);
    }

    public sealed class ComBaselineFeatureLines : AeccBaselineFeatureLines
    {
        internal ComBaselineFeatureLines(List<ComCorridorFeatureLines> groups) { FeatureLinesCol = new ComCorridorFeatureLinesCol(groups); }
        public AeccFeatureLinesCol FeatureLinesCol { get; }
    }

    /// <summary>The feature line collections of a baseline, one per point code.</summary>
    public sealed class ComCorridorFeatureLinesCol : ComList<AeccFeatureLines>, AeccFeatureLinesCol
    {
        internal ComCorridorFeatureLinesCol(IEnumerable<ComCorridorFeatureLines> l) : base(l) { }
        public new double Count => base.Count;
        public AeccFeatureLines this[int i] => Find(i);
    }

    /// <summary>The feature lines of one code.</summary>
    public sealed class ComCorridorFeatureLines : ComList<AeccFeatureLine>, AeccFeatureLines
    {
        internal ComCorridorFeatureLines(string code, IEnumerable<ComCorridorFeatureLine> l) : base(l) { CodeName = code; }
        internal string CodeName { get; }
        public new double Count => base.Count;
        public AeccFeatureLine this[int i] => Find(i);
        public object FeatureLineCodeInfo => new ComFeatureLineCode(CodeName);
    }

    public sealed class ComFeatureLineCode : AeccFeatureLineCodeInfo
    {
        internal ComFeatureLineCode(string code) { CodeName = code; }
        public string CodeName { get; }
        object AeccFeatureLineCodeInfo.CodeName => CodeName;
    }

    public sealed class ComCorridorFeatureLine : AeccFeatureLine
    {
        internal ComCorridorFeatureLine(string code, List<ComCorridorFeatureLinePoint> pts) { CodeName = code; FeatureLinePoints = new ComCorridorFeatureLinePoints(pts); }
        public string CodeName { get; }
        public AeccFeatureLinePoints FeatureLinePoints { get; }
    }

    public sealed class ComCorridorFeatureLinePoints : ComList<AeccFeatureLinePoint>, AeccFeatureLinePoints
    {
        internal ComCorridorFeatureLinePoints(IEnumerable<ComCorridorFeatureLinePoint> l) : base(l) { }
        public new double Count => base.Count;
        public AeccFeatureLinePoint this[int i] => Find(i);
    }

    /// <summary>A point of a corridor feature line: its station and drawing point.</summary>
    public sealed class ComCorridorFeatureLinePoint : AeccFeatureLinePoint
    {
        private readonly Point3d p;
        internal ComCorridorFeatureLinePoint(double station, Point3d point) { Station = station; p = point; }
        public double Station { get; }
        public double[] XYZ => new[] { p.X, p.Y, p.Z };
    }
}
