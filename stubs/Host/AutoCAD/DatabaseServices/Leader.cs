// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Leader, part of the CAD host: a leader line through its
// vertices with an arrowhead at the first one; its COM automation face (AcadLeader) is the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Leader : Entity, AcadLeader
    {
        public List<Point3d> Vertices { get; set; } = new List<Point3d>();
        public double ArrowheadSize { get; set; } = 0.18;
        public void AppendVertex(Point3d point) => Vertices.Add(point);
        protected override IEnumerable<Point3d> Points() => Vertices;
        public override void TransformBy(Matrix3d m) { Vertices = Vertices.Select(m.Transform).ToList(); }

        double AcadLeader.ArrowheadSize { get => ArrowheadSize; set => ComWrite(() => ArrowheadSize = value); }
        /// <summary>The vertices as x, y, z triples.</summary>
        double[] AcadLeader.Coordinates
        {
            get => Vertices.SelectMany(p => new[] { p.X, p.Y, p.Z }).ToArray();
            set => ComWrite(() => Vertices = Enumerable.Range(0, value.Length / 3).Select(i => new Point3d(value[3 * i], value[3 * i + 1], value[3 * i + 2])).ToList());
        }
        string AcadLeader.Handle { get => Handle.ToString(); set => throw new InvalidOperationException("Handle is read-only"); }
        void AcadLeader.Delete() => Erase();
    }
}
