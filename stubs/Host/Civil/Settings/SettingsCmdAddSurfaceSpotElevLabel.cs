// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSurfaceSpotElevLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSurfaceSpotElevLabel
    {
    }
}
