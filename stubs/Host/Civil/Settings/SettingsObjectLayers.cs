// Host stand-in: Autodesk.Civil.Settings.SettingsObjectLayers, part of the civil add-on: the layer that new objects
// of each kind go on (DrawingSettings.ObjectLayerSettings); a kind not set yet uses layer "0". A layer given must
// exist in the drawing.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    /// <summary>Stand-in only: the drawing's object layers, by the number of the object kind.</summary>
    public partial class ObjectLayerDefaults : DBObject
    {
        public Dictionary<string, string> Layers { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
    }

    public partial class SettingsObjectLayers
    {
        private readonly Database db;
        internal SettingsObjectLayers(Database database) { db = database; }
        public SettingsObjectLayer GetObjectLayerSetting(SettingsObjectLayerType kind) => new SettingsObjectLayer(db, ((int)kind).ToString());
    }

    public partial class SettingsObjectLayer
    {
        private readonly Database db; private readonly string key;
        internal SettingsObjectLayer(Database database, string k) { db = database; key = k; }
        private ObjectLayerDefaults Defaults => StandIn.CivilData.Of<ObjectLayerDefaults>(db);
        public string LayerName
        {
            get => Defaults.Layers.TryGetValue(key, out var l) ? l : "0";
            set
            {
                if (!db.Live<LayerTableRecord>().Any(l => string.Equals(l.Name, value, StringComparison.OrdinalIgnoreCase)))
                    throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.KeyNotFound, "there is no layer " + value);
                Defaults.UpgradeOpen();
                Defaults.Layers[key] = value;
            }
        }
    }
}
