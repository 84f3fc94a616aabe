// Host stand-in: Autodesk.Civil.DatabaseServices.TinVolumeSurface, part of the civil add-on: the difference of a
// comparison surface and a base surface where both exist, with its cut and fill volumes. The COM side
// (AeccTinVolumeSurface) is the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbVSurfaceTin", "AECC_TINVOLUME_SURFACE")]
    public partial class TinVolumeSurface : Surface, AeccTinVolumeSurface
    {
        public ObjectId BaseSurfaceId { get; set; }
        public ObjectId ComparisonSurfaceId { get; set; }
        private Surface Base => BaseSurfaceId.Target as Surface ?? throw new InvalidOperationException("the volume surface " + Name + " has no base surface");
        private Surface Comparison => ComparisonSurfaceId.Target as Surface ?? throw new InvalidOperationException("the volume surface " + Name + " has no comparison surface");

        /// <summary>The vertices of both surfaces where both have an elevation, at (comparison - base).</summary>
        internal override (IEnumerable<Point3d>, IList<List<Point2d>>, IList<List<Point2d>>, IList<List<Point2d>>) Data()
        {
            Tin b = Base.Model, c = Comparison.Model;
            var pts = new List<Point3d>();
            foreach (var v in b.V.Concat(c.V))
            {
                var zb = b.ElevationAt(v.X, v.Y); var zc = c.ElevationAt(v.X, v.Y);
                if (zb != null && zc != null) pts.Add(new Point3d(v.X, v.Y, zc.Value - zb.Value));
            }
            return (pts, null, null, null);
        }
        /// <summary>Triangles stay where both surfaces are.</summary>
        internal override bool Keeps(double x, double y) => Base.Model.ElevationAt(x, y) != null && Comparison.Model.ElevationAt(x, y) != null;
        internal override string DataKey() => Base.DataKey() + "#" + Comparison.DataKey();

        public override AeccSurfaceType Type => AeccSurfaceType.aecckTinVolumeSurface;
        public void Rebuild() { }
        public void Update() { }
        public override object Statistics => new VolumeStatistics(this);

        /// <summary>Elevation figures of the difference, and its fill (comparison above base) and cut volumes.</summary>
        public sealed class VolumeStatistics : SurfaceStatistics
        {
            internal VolumeStatistics(TinVolumeSurface surface) : base(surface) { }
            public double FillVolume => s.Model.Volumes().fill;
            public double CutVolume => s.Model.Volumes().cut;
            public double NetVolume => FillVolume - CutVolume;
        }
    }
}
