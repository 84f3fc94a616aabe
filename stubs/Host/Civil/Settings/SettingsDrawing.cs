// Host stand-in: Autodesk.Civil.Settings.SettingsDrawing, part of the civil add-on: the drawing-wide settings of a
// drawing's civil document (managed Settings.DrawingSettings and COM Settings.DrawingSettings alike).
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsDrawing
    {
        private readonly Database db;
        internal SettingsDrawing(Database database) { db = database; }
        public SettingsObjectLayers ObjectLayerSettings => new SettingsObjectLayers(db);
        public SettingsUnitZone UnitZoneSettings => StandIn.CivilData.Of<SettingsUnitZone>(db);
    }

    /// <summary>The units and zone of the drawing: its coordinate system code (e.g. "UTM84-14N", or "" for none).</summary>
    public partial class SettingsUnitZone : DBObject
    {
        public string CoordinateSystemCode { get; set; } = "";
    }

    /// <summary>The settings of the point commands: the number the next new point takes.</summary>
    public partial class PointCreationSettings : DBObject
    {
        public uint NextPointNumber { get; set; } = 1;
    }

    /// <summary>The settings root of a civil document (managed CivilDocument.Settings, COM Document.Settings).</summary>
    public partial class SettingsRoot : Autodesk.AECC.Interop.Land.AeccSettingsRoot
    {
        private readonly Database db;
        internal SettingsRoot(Database database) { db = database; }
        public object DrawingSettings { get => new SettingsDrawing(db); set => throw new NotSupportedException(); }
        public object GeneralSettings { get => AmbientTree(); set => throw new NotSupportedException(); }
        /// <summary>COM: PointSettings.CreationSettings.NextPointNumber.Value.</summary>
        public object PointSettings => new Level(new Level(null, new NextNumber(db)), null);
        /// <summary>COM: PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value.</summary>
        public object PointCommandsSettings => new Level(null, null, new Level(null, null, null, new Level(null, new NextNumber(db))));

        /// <summary>One level of the point settings' tree.</summary>
        public sealed class Level
        {
            internal Level(Level creation, NextNumber next, Level create = null, Level identity = null) { CreationSettings = creation; NextPointNumber = next; CreatePointsSettings = create; PointIdentitySettings = identity; }
            public Level CreationSettings { get; }
            public NextNumber NextPointNumber { get; }
            public Level CreatePointsSettings { get; }
            public Level PointIdentitySettings { get; }
        }

        /// <summary>The next point number setting, read and written through Value.</summary>
        public sealed class NextNumber
        {
            private readonly Database db;
            internal NextNumber(Database database) { db = database; }
            public int Value { get => (int)StandIn.CivilData.Of<PointCreationSettings>(db).NextPointNumber; set => StandIn.CivilData.Of<PointCreationSettings>(db).NextPointNumber = (uint)Math.Max(1, value); }
        }
    }
}

namespace StandIn
{
    /// <summary>The one object of a kind that holds a drawing's civil settings, made with its defaults when missing.</summary>
    internal static class CivilData
    {
        internal static T Of<T>(Database db) where T : DBObject, new()
        {
            foreach (var o in db.Live<T>()) return o;
            var n = new T();
            db.AddObject(n, ObjectId.Null);
            return n;
        }
    }
}
