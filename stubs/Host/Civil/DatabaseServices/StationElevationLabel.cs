// Host stand-in: Autodesk.Civil.DatabaseServices.StationElevationLabel, part of the civil add-on: a label of a profile
// view (FeatureId) at a station and elevation, drawn with a label style and a marker style; moving it moves the
// point it labels.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class StationElevationLabel : Label
    {
        public ObjectId MarkerStyleId { get; set; }

        /// <summary>Labels a station and elevation of a profile view (in its space).</summary>
        public static ObjectId Create(ObjectId profileViewId, ObjectId styleId, ObjectId markerStyleId, double station, double elevation)
        {
            if (!(profileViewId.Target is ProfileView pv)) throw new ArgumentException("not a profile view");
            var at = pv.PointAt(station, elevation);
            var l = new StationElevationLabel { FeatureId = profileViewId, StyleId = styleId, MarkerStyleId = markerStyleId, AnchorLocation = at, LabelLocation = at, Layer = pv.Layer };
            return pv.Database.AddObject(l, pv.OwnerId);
        }

        public override void TransformBy(Matrix3d m) { AnchorLocation = m.Transform(AnchorLocation); LabelLocation = m.Transform(LabelLocation); }

        /// <summary>The station and elevation of the labelled point in its view.</summary>
        internal override string Field(string name, LabelText.Format format)
        {
            if (!(FeatureId.Target is ProfileView pv)) return null;
            double sta = 0, el = 0;
            pv.FindStationAndElevationAtXY(AnchorLocation.X, AnchorLocation.Y, ref sta, ref el);
            switch (name.ToLowerInvariant())
            {
                case "station value": return pv.Alignment?.GetStationStringWithEquations(sta);
                case "elevation value": case "profile view point elevation": return format.Number(el);
                default: return null;
            }
        }
    }
}
