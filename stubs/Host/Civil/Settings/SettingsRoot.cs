// Host stand-in: Autodesk.Civil.Settings, the settings the relationship and labelling code reads: the drawing's
// units and scale (SettingsUnitZone) and the ambient precisions, reached through automation as
// Settings.GeneralSettings.AmbientSettings.{Elevation,Distance,GradeSlope}Settings.{Precision,Unit}.Value.
using Autodesk.AutoCAD.DatabaseServices;
using StandIn;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsUnitZone
    {
        public DrawingUnitType DrawingUnits { get; set; } = DrawingUnitType.Meters;
        public double DrawingScale { get; set; } = 1;
    }

    /// <summary>Stand-in only: the drawing's ambient precisions (the number of decimals shown).</summary>
    public partial class SettingsAmbient : DBObject
    {
        public int ElevationPrecision { get; set; } = 2;
        public int DistancePrecision { get; set; } = 2;
        public int SlopePrecision { get; set; } = 2;
    }

    public partial class SettingsRoot
    {
        private object AmbientTree()
        {
            var a = CivilData.Of<SettingsAmbient>(db);
            var unit = CivilData.Of<SettingsUnitZone>(db).DrawingUnits == DrawingUnitType.Feet ? Autodesk.AECC.Interop.Land.AeccCoordinateUnitType.aeccCoordinateUnitFoot : Autodesk.AECC.Interop.Land.AeccCoordinateUnitType.aeccCoordinateUnitMeter;
            return new ComSettingsNode(("AmbientSettings", new ComSettingsNode(
                ("ElevationSettings", new ComSettingsNode(("Precision", new ComSettingValue(a.ElevationPrecision)))),
                ("DistanceSettings", new ComSettingsNode(("Precision", new ComSettingValue(a.DistancePrecision)), ("Unit", new ComSettingValue(unit)))),
                ("GradeSlopeSettings", new ComSettingsNode(("Precision", new ComSettingValue(a.SlopePrecision)))))));
        }
    }
}
