// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel, part of the civil add-on: the settings of the
// command that adds one segment label (its line and curve label styles, by name).
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSegmentLabel
    {
        internal SettingsCmdAddSegmentLabel(Database db) { Styles = new SegmentLabelStyles(db, nameof(SettingsCmdAddSegmentLabel)); }
        public SegmentLabelStyles Styles { get; }
    }

    /// <summary>The line and curve label style names of a segment label command.</summary>
    public sealed class SegmentLabelStyles
    {
        internal SegmentLabelStyles(Database db, string command)
        {
            LineLabel = new SettingValue<string>(db, command + ".Styles.LineLabel", "Standard");
            CurveLabel = new SettingValue<string>(db, command + ".Styles.CurveLabel", "Standard");
        }
        public SettingValue<string> LineLabel { get; }
        public SettingValue<string> CurveLabel { get; }
    }
}
