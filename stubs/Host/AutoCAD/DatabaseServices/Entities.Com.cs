// Host stand-in: the COM automation faces of polylines, 3D polylines, block references and attribute references
// (AcadLWPolyline, Acad3DPolyline, AcadBlockReference, AcadAttributeReference): the same objects as the managed side.
using System;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    internal static class ComPoint
    {
        internal static double[] Of(Point3d p) => new[] { p.X, p.Y, p.Z };
        internal static double[] Values(object a) => ((Array)a).Cast<object>().Select(Convert.ToDouble).ToArray();
        internal static Point3d ToPoint(object a) { var v = Values(a); return new Point3d(v[0], v[1], v.Length > 2 ? v[2] : 0); }
    }

    public partial class Polyline : AcadLWPolyline
    {
        object AcadLWPolyline.Coordinates
        {
            get => Vertices.SelectMany(v => new[] { v.X, v.Y }).ToArray();
            set
            {
                var v = ComPoint.Values(value);
                Vertices = Enumerable.Range(0, v.Length / 2).Select(i => new Point2d(v[2 * i], v[2 * i + 1])).ToList();
                while (Bulges.Count < Vertices.Count) Bulges.Add(0);
                if (Bulges.Count > Vertices.Count) Bulges.RemoveRange(Vertices.Count, Bulges.Count - Vertices.Count);
            }
        }
        double AcadLWPolyline.GetBulge(int index) => GetBulgeAt(index);
        object AcadLWPolyline.IntersectWith(AcadEntity other, object extendOption) => throw new NotImplementedException("the stand-in does not serve IntersectWith through COM yet");
        object AcadLWPolyline.Offset(double distance) => throw new NotImplementedException("the stand-in does not serve Offset through COM yet");
    }

    public partial class Polyline3d : Acad3DPolyline
    {
        object Acad3DPolyline.Coordinates
        {
            get => this.Cast<ObjectId>().SelectMany(i => ComPoint.Of(((PolylineVertex3d)i.Target).Position)).ToArray();
            set
            {
                var v = ComPoint.Values(value);
                foreach (var i in this.Cast<ObjectId>().ToList()) i.Target.Erase();
                for (int k = 0; k + 2 < v.Length; k += 3) AppendVertex(new PolylineVertex3d(new Point3d(v[k], v[k + 1], v[k + 2])));
            }
        }
        void Acad3DPolyline.Move(object fromPoint, object toPoint) => TransformBy(Matrix3d.Displacement(ComPoint.ToPoint(toPoint) - ComPoint.ToPoint(fromPoint)));
    }

    public partial class BlockReference : AcadBlockReference
    {
        object AcadBlockReference.GetAttributes() => AttributeCollection.Cast<ObjectId>().Select(i => (AcadAttributeReference)i.Target).ToArray();
        object AcadBlockReference.InsertionPoint { get => ComPoint.Of(Position); set => TransformBy(Matrix3d.Displacement(ComPoint.ToPoint(value) - Position)); }
    }

    public partial class AttributeReference : AcadAttributeReference
    {
        object AcadAttributeReference.InsertionPoint { get => ComPoint.Of(Position); set => Position = ComPoint.ToPoint(value); }
        string AcadAttributeReference.TagString { get => Tag; set => Tag = value; }
    }
}
