// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels, part of the civil add-on: the settings of the
// command that adds segment labels to every segment (its line and curve label styles, by name); one object per drawing.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSegmentLabels : DBObject
    {
        public string LineLabelStyle { get; set; } = "Standard";
        public string CurveLabelStyle { get; set; } = "Standard";
        public SegmentLabelStyles Styles => new SegmentLabelStyles(new SettingText(this, () => LineLabelStyle, v => LineLabelStyle = v), new SettingText(this, () => CurveLabelStyle, v => CurveLabelStyle = v));
    }
}
