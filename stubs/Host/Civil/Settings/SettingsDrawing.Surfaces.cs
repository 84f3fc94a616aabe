// Host stand-in: the volume precision of a drawing's ambient settings (Autodesk.Civil.Settings), reached through
// automation as Settings.DrawingSettings.AmbientSettings.VolumeSettings.Precision.Value.
using StandIn;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsAmbient
    {
        public int VolumePrecision { get; set; } = 2;
    }

    public partial class SettingsDrawing
    {
        public object AmbientSettings => new ComSettingsNode(("VolumeSettings", new ComSettingsNode(("Precision", new ComSettingValue(CivilData.Of<SettingsAmbient>(db).VolumePrecision)))));
    }
}
