// Host stand-in: Autodesk.Civil.DatabaseServices.FeatureLine as a curve, as the relationship code reads it
// (closest point, distance at a point, point at a distance): parameter i is at its i-th point; distances are
// measured in plan, as along the feature line itself.
using System;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class FeatureLine
    {
        public override double EndParam => Math.Max(0, Vertices.Count - 1);
        public override Point3d GetPointAtParameter(double t)
        {
            if (Vertices.Count == 0) return Point3d.Origin;
            if (Vertices.Count == 1) return Vertices[0];
            int i = Math.Max(0, Math.Min((int)Math.Floor(t), Vertices.Count - 2));
            return Vertices[i] + (Vertices[i + 1] - Vertices[i]) * (t - i);
        }
        public override double GetDistanceAtParameter(double t)
        {
            double d = 0;
            for (int i = 0; i + 1 < Vertices.Count && i < t; i++) d += Plan(Vertices[i], Vertices[i + 1]) * Math.Min(1, t - i);
            return d;
        }
        public override double GetParameterAtDistance(double dist)
        {
            double d = 0;
            for (int i = 0; i + 1 < Vertices.Count; i++) { var l = Plan(Vertices[i], Vertices[i + 1]); if (d + l >= dist) return l == 0 ? i : i + (dist - d) / l; d += l; }
            return EndParam;
        }
    }
}
