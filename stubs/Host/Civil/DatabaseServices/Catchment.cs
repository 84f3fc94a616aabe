// Host stand-in: Autodesk.Civil.DatabaseServices.Catchment, part of the civil add-on: a drainage area with its
// boundary, runoff coefficient, time of concentration and references (surface, pipe network, structure).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbCatchment", "AECC_CATCHMENT")]
    public partial class Catchment : Entity
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        /// <summary>The boundary in plan, a closed ring of points.</summary>
        public List<Point2d> Boundary { get; set; } = new List<Point2d>();
        public double RunoffCoefficient { get; set; }
        /// <summary>Time of concentration, in minutes.</summary>
        public double TimeOfConcentration { get; set; }
        public string TimeOfConcentrationCalculationMethod { get; set; } = "";
        public string CatchmentGroupName { get; set; } = "";
        public ObjectId ReferenceSurfaceId { get; set; }
        public ObjectId ReferencePipeNetworkId { get; set; }
        public ObjectId ReferencePipeNetworkStructureId { get; set; }

        /// <summary>The plan area inside the boundary, in square drawing units.</summary>
        public double Area2d
        {
            get
            {
                double s = 0;
                for (int i = 0; i < Boundary.Count; i++) { var a = Boundary[i]; var b = Boundary[(i + 1) % Boundary.Count]; s += a.X * b.Y - b.X * a.Y; }
                return Math.Abs(s) / 2;
            }
        }

        /// <summary>The labels of this catchment.</summary>
        public ObjectIdCollection GetAvailableCatchmentLabelIds() =>
            new ObjectIdCollection(Database.Live<CatchmentLabel>().Where(l => l.FeatureId == ObjectId).Select(l => l.ObjectId).ToArray());

        protected override IEnumerable<Point3d> Points() => Boundary.Select(p => new Point3d(p.X, p.Y, 0));

        /// <summary>The value of a catchment property field of label text.</summary>
        internal string Field(string name, LabelText.Format f)
        {
            switch (name.ToLowerInvariant())
            {
                case "name": return Name;
                case "description": return Description;
                case "2d area of catchment": return f.Number(Area(f.Unit));
                case "containing catchment group": return CatchmentGroupName;
                case "reference pipe network": return NameOf(ReferencePipeNetworkId);
                case "reference pipe network structure": return NameOf(ReferencePipeNetworkStructureId);
                case "reference surface": return NameOf(ReferenceSurfaceId);
                case "runoff coefficient": return f.Number(RunoffCoefficient);
                case "time of concentration method": return TimeOfConcentrationCalculationMethod;
                case "time of concentration": return f.Number(TimeOfConcentration);
            }
            return null;
        }

        /// <summary>The area in a unit of the field (sq_m, sq_ft), from the drawing's unit.</summary>
        private double Area(string unit)
        {
            bool feet = StandIn.CivilData.Of<Autodesk.Civil.Settings.SettingsUnitZone>(Database).DrawingUnits == Autodesk.Civil.Settings.DrawingUnitType.Feet;
            double m2 = feet ? Area2d * 0.09290304 : Area2d;
            switch (unit)
            {
                case "sq_m": return m2;
                case "sq_ft": return m2 / 0.09290304;
                case "": return Area2d;
            }
            throw new ArgumentException("unknown area unit " + unit);
        }

        private static string NameOf(ObjectId id) => id.IsNull || id.IsErased ? "" : Convert.ToString(id.Target.GetType().GetProperty("Name")?.GetValue(id.Target) ?? "");
    }
}
