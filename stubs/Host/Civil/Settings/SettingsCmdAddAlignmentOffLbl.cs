// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddAlignmentOffLbl, part of the civil add-on: the settings of the
// command that adds alignment station offset labels (StyleSettings.StationOffsetLabelStyle, by name).
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddAlignmentOffLbl
    {
        internal SettingsCmdAddAlignmentOffLbl(Database db) { StyleSettings = new OffsetLabelStyles(db); }
        public OffsetLabelStyles StyleSettings { get; }

        public sealed class OffsetLabelStyles
        {
            internal OffsetLabelStyles(Database db) { StationOffsetLabelStyle = new SettingValue<string>(db, nameof(SettingsCmdAddAlignmentOffLbl) + ".StyleSettings.StationOffsetLabelStyle", "Standard"); }
            public SettingValue<string> StationOffsetLabelStyle { get; }
        }
    }
}
