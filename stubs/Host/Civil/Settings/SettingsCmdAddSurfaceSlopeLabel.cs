// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSurfaceSlopeLabel, part of the civil add-on: the settings of the
// command that adds surface slope labels (its label style).
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSurfaceSlopeLabel : SettingsSurface
    {
        internal SettingsCmdAddSurfaceSlopeLabel(Database db) { Styles = new StyleSettings(db); }

        public sealed class StyleSettings
        {
            internal StyleSettings(Database db) { SurfaceSlopeLabelStyleId = new LabelStyleIdSetting(db, nameof(SettingsCmdAddSurfaceSlopeLabel) + ".Styles.SurfaceSlopeLabelStyleId", LabelStyleKind.SurfaceSlope); }
            public LabelStyleIdSetting SurfaceSlopeLabelStyleId { get; }
        }
    }
}
