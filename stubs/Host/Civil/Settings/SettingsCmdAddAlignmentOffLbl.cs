// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddAlignmentOffLbl, part of the civil add-on: the settings of the
// command that adds alignment station offset labels (StyleSettings.StationOffsetLabelStyle, by name); one object per drawing.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddAlignmentOffLbl : DBObject
    {
        public string StationOffsetLabelStyle { get; set; } = "Standard";
        public OffsetLabelStyles StyleSettings => new OffsetLabelStyles(new SettingText(this, () => StationOffsetLabelStyle, v => StationOffsetLabelStyle = v));

        public sealed class OffsetLabelStyles
        {
            internal OffsetLabelStyles(SettingText style) { StationOffsetLabelStyle = style; }
            public SettingText StationOffsetLabelStyle { get; }
        }
    }
}
