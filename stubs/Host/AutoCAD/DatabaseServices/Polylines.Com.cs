// Host stand-in: the COM automation faces of lightweight and 3D polylines (AcadLWPolyline, Acad3DPolyline): the
// same objects as the managed side.
using System;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Polyline : AcadLWPolyline
    {
        object AcadLWPolyline.Coordinates
        {
            get => Vertices.SelectMany(v => new[] { v.X, v.Y }).ToArray();
            set
            {
                var v = ((Array)value).Cast<object>().Select(Convert.ToDouble).ToArray();
                ComWrite(() =>
                {
                    Vertices = Enumerable.Range(0, v.Length / 2).Select(i => new Point2d(v[2 * i], v[2 * i + 1])).ToList();
                    while (Bulges.Count < Vertices.Count) Bulges.Add(0);
                    if (Bulges.Count > Vertices.Count) Bulges.RemoveRange(Vertices.Count, Bulges.Count - Vertices.Count);
                });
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
            get => this.Cast<ObjectId>().SelectMany(i => ComPoint(((PolylineVertex3d)i.Target).Position)).ToArray();
            set
            {
                var v = ((Array)value).Cast<object>().Select(Convert.ToDouble).ToArray();
                foreach (var i in this.Cast<ObjectId>().ToList()) i.Target.Erase();
                for (int k = 0; k + 2 < v.Length; k += 3) AppendVertex(new PolylineVertex3d(new Point3d(v[k], v[k + 1], v[k + 2])));
            }
        }
        void Acad3DPolyline.Move(double[] fromPoint, double[] toPoint) => ComWrite(() => TransformBy(Matrix3d.Displacement(ComPoint(toPoint) - ComPoint(fromPoint))));
    }
}
