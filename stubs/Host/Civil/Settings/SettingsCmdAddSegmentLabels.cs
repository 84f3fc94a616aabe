// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels, part of the civil add-on: the settings of the
// command that adds segment labels to every segment (its line and curve label styles, by name).
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSegmentLabels
    {
        internal SettingsCmdAddSegmentLabels(Database db) { Styles = new SegmentLabelStyles(db, nameof(SettingsCmdAddSegmentLabels)); }
        public SegmentLabelStyles Styles { get; }
    }
}
