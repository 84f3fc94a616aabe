// Host stand-in: Autodesk.Civil.Settings.SettingsRoot and SettingsUnitZone, part of the civil add-on: the
// drawing's civil settings, read from the settings object saved with the drawing (CivilDrawingSettings).
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    /// <summary>Stand-in only: the civil settings saved with a drawing; a drawing without one has these defaults.</summary>
    public partial class CivilDrawingSettings : DBObject
    {
        public DrawingUnitType DrawingUnits { get; set; } = DrawingUnitType.Meters;
        public double DrawingScale { get; set; } = 1;
        public int ElevationPrecision { get; set; } = 2;
        public int DistancePrecision { get; set; } = 2;
        public int SlopePrecision { get; set; } = 2;
        internal static CivilDrawingSettings Of(Database db) => db?.AllObjects.OfType<CivilDrawingSettings>().FirstOrDefault(o => !o.IsErased) ?? new CivilDrawingSettings();
    }

    public partial class SettingsRoot
    {
        private readonly Database db;
        internal SettingsRoot(Database database) { db = database; }
        public SettingsDrawing DrawingSettings => new SettingsDrawing(db);
    }

    public partial class SettingsDrawing
    {
        private readonly Database db;
        public SettingsDrawing() { }
        internal SettingsDrawing(Database database) { db = database; }
        public SettingsUnitZone UnitZoneSettings => new SettingsUnitZone(db);
    }

    public partial class SettingsUnitZone
    {
        private readonly Database db;
        internal SettingsUnitZone(Database database) { db = database; }
        public DrawingUnitType DrawingUnits => CivilDrawingSettings.Of(db).DrawingUnits;
        public double DrawingScale => CivilDrawingSettings.Of(db).DrawingScale;
    }
}
