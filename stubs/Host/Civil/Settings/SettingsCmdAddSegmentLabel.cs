// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel, part of the civil add-on: the settings of the
// command that adds one segment label (its line and curve label styles, by name); one object per drawing.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSegmentLabel : DBObject
    {
        public string LineLabelStyle { get; set; } = "Standard";
        public string CurveLabelStyle { get; set; } = "Standard";
        public SegmentLabelStyles Styles => new SegmentLabelStyles(new SettingText(this, () => LineLabelStyle, v => LineLabelStyle = v), new SettingText(this, () => CurveLabelStyle, v => CurveLabelStyle = v));
    }

    /// <summary>The line and curve label style names of a segment label command.</summary>
    public sealed class SegmentLabelStyles
    {
        internal SegmentLabelStyles(SettingText line, SettingText curve) { LineLabel = line; CurveLabel = curve; }
        public SettingText LineLabel { get; }
        public SettingText CurveLabel { get; }
    }
}
