// Host stand-in: Autodesk.Civil.Settings.SettingsCmdAddSurfaceSpotElevLabel, part of the civil add-on: the settings of
// the command that adds surface spot elevation labels (its label style).
using System;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsCmdAddSurfaceSpotElevLabel : SettingsSurface
    {
        internal SettingsCmdAddSurfaceSpotElevLabel(Database db) { Styles = new StyleSettings(db); }

        public sealed class StyleSettings
        {
            internal StyleSettings(Database db) { SurfaceSpotElevationLabelStyleId = new LabelStyleIdSetting(db, nameof(SettingsCmdAddSurfaceSpotElevLabel) + ".Styles.SurfaceSpotElevationLabelStyleId", LabelStyleKind.SurfaceSpotElevation); }
            public LabelStyleIdSetting SurfaceSpotElevationLabelStyleId { get; }
        }
    }

    /// <summary>Stand-in only: a label style setting; unset (or erased) it is the drawing's first label style of its kind.</summary>
    public sealed class LabelStyleIdSetting
    {
        private readonly Database db; private readonly string path; private readonly LabelStyleKind kind;
        internal LabelStyleIdSetting(Database database, string settingPath, LabelStyleKind styleKind) { db = database; path = settingPath; kind = styleKind; }
        public ObjectId Value
        {
            get
            {
                var handle = new SettingValue<string>(db, path, "").Value;
                var id = handle.Length == 0 ? ObjectId.Null : db.TryGetObjectId(long.Parse(handle, NumberStyles.HexNumber));
                return !id.IsNull && !id.IsErased ? id : db.Live<LabelStyle>().Where(s => s.Kind == kind).Select(s => s.ObjectId).FirstOrDefault();
            }
            set => new SettingValue<string>(db, path, "").Value = value.IsNull ? "" : value.Handle.ToString();
        }
    }
}
