// Host stand-in: Autodesk.Civil.DatabaseServices.CogoPoint, part of the civil add-on: a numbered survey point
// with its descriptions, styles and user-defined property values. The COM side (AeccPoint) is the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbCogoPoint", "AECC_COGO_POINT")]
    public partial class CogoPoint : Entity, Autodesk.AECC.Interop.Land.AeccPoint
    {
        public uint PointNumber { get; set; }
        public string PointName { get; set; } = "";
        public Point3d Location { get; set; }
        public double Easting { get => Location.X; set => Location = new Point3d(value, Location.Y, Location.Z); }
        public double Northing { get => Location.Y; set => Location = new Point3d(Location.X, value, Location.Z); }
        public double Elevation { get => Location.Z; set => Location = new Point3d(Location.X, Location.Y, value); }
        public string RawDescription { get; set; } = "";
        /// <summary>The raw description put through the first description key whose code fits it.</summary>
        public string FullDescription => PointDescriptionKey.Match(Database, RawDescription)?.Apply(RawDescription) ?? RawDescription;
        public double Rotation { get; set; }
        public ObjectId LabelStyleId { get; set; }
        public Point3d LabelLocation { get; set; }
        public double LabelRotation { get; set; }
        public object Latitude { get; set; }
        public object Longitude { get; set; }
        /// <summary>Persisted: the user-defined property values, by property name, as text.</summary>
        [Persisted] internal Dictionary<string, string> UDPValues { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public string GetUDPValue(UDPString udp) => (string)udp.ValueOf(UDPValues);
        public int GetUDPValue(UDPInteger udp) => (int)udp.ValueOf(UDPValues);
        public bool GetUDPValue(UDPBoolean udp) => (bool)udp.ValueOf(UDPValues);
        public double GetUDPValue(UDPDouble udp) => (double)udp.ValueOf(UDPValues);
        public string GetUDPValue(UDPEnumeration udp) => (string)udp.ValueOf(UDPValues);

        protected override IEnumerable<Point3d> Points() { yield return Location; }
        public override void TransformBy(Matrix3d m) { Location = m.Transform(Location); }

        /// <summary>The point's raw description set as the host does it: a fitting description key sets the layer and styles.</summary>
        private void Describe(string raw)
        {
            RawDescription = raw ?? "";
            var key = PointDescriptionKey.Match(Database, RawDescription);
            if (key == null) return;
            if (key.OverrideLayer && key.Layer.Length > 0) Layer = key.Layer;
            if (key.OverridePointStyle && !key.PointStyleId.IsNull) StyleId = key.PointStyleId;
            var label = StyleBase.Named<PointLabelStyle>(Database, key.PointLabelStyle);
            if (label != null) LabelStyleId = label.ObjectId;
        }

        // ---- the COM face (AeccPoint) ----
        int Autodesk.AECC.Interop.Land.AeccPoint.Number
        {
            get => (int)PointNumber;
            set
            {
                if (value <= 0) throw new ArgumentException("a point number must be positive");
                if (Database.Live<CogoPoint>().Any(p => p != this && p.PointNumber == value)) throw new ArgumentException("point number " + value + " is in use");
                PointNumber = (uint)value;
            }
        }
        string Autodesk.AECC.Interop.Land.AeccPoint.Name { get => PointName; set => PointName = value ?? ""; }
        string Autodesk.AECC.Interop.Land.AeccPoint.RawDescription { get => RawDescription; set => Describe(value); }
        string Autodesk.AECC.Interop.Land.AeccPoint.Handle => Handle.ToString();
        double Autodesk.AECC.Interop.Land.AeccPoint.Location(int i) => i == 0 ? Location.X : i == 1 ? Location.Y : Location.Z;
        string Autodesk.AECC.Interop.Land.AeccPoint.Style
        {
            get => (StyleId.Target as PointStyle)?.Name ?? "";
            set => StyleId = (StyleBase.Named<PointStyle>(Database, value) ?? throw new ArgumentException("there is no point style " + value)).ObjectId;
        }
        string Autodesk.AECC.Interop.Land.AeccPoint.StyleName => ((Autodesk.AECC.Interop.Land.AeccPoint)this).Style;
        /// <summary>The point's label style object (Nothing for none); set by the style or by its name.</summary>
        object Autodesk.AECC.Interop.Land.AeccPoint.LabelStyle
        {
            get => LabelStyleId.Target as PointLabelStyle;
            set => LabelStyleId = (value as PointLabelStyle ?? StyleBase.Named<PointLabelStyle>(Database, Convert.ToString(value)) ?? throw new ArgumentException("there is no point label style " + value)).ObjectId;
        }
        void Autodesk.AECC.Interop.Land.AeccPoint.Delete() => Erase();
        /// <summary>Changes made through the COM face take effect at once; Update has nothing left to do.</summary>
        void Autodesk.AECC.Interop.Land.AeccPoint.Update() { }
    }
}
