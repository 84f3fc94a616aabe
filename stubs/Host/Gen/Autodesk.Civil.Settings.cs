using System;

namespace Autodesk.Civil.Settings
{
    public enum DrawingUnitType
    {
            Feet,
        Meters,
    }
    public partial class SettingsCmdAddSegmentLabel
    {
    }
    public partial class SettingsDrawing
    {
            public object ObjectLayerSettings { get; set; }
    }
    public enum SettingsObjectLayerType
    {
    }
    public partial class SettingsPipeNetwork
    {
            public object Grade { get; set; }
        public object NameFormat { get; set; }
    }
    public partial class SettingsSurface
    {
            public object Styles { get; set; }
    }
    public partial class SettingsCmdAddSurfaceSlopeLabel
    {
    }
    public partial class SettingsCmdAddSurfaceSpotElevLabel
    {
    }
}
