// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSegmentLabel
    {
    }
}
