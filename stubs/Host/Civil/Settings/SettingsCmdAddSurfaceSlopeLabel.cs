// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSurfaceSlopeLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSurfaceSlopeLabel
    {
    }
}
