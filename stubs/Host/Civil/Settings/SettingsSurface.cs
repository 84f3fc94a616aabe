// Host stand-in: Autodesk.Civil.Settings.SettingsSurface, part of the civil add-on: the settings of the surface commands
// (SettingsCmdAddSurfaceSpotElevLabel, SettingsCmdAddSurfaceSlopeLabel), whose Styles each command fills.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsSurface
    {
        public object Styles { get; protected set; }
    }
}
