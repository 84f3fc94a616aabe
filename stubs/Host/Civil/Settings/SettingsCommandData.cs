// Host stand-in: the stored values of the civil add-on's command and tag settings of a drawing (Autodesk.Civil.Settings):
// one object of the drawing holds them by path, e.g. "TagSettings.Creation.LinesStartingNumber"; a value not stored
// yet reads as its default. The label commands' settings are objects of their own (SettingsRoot.GetSettings(Of T)).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    /// <summary>Stand-in only: the values of the command settings, by path.</summary>
    public partial class SettingsCommandData : DBObject
    {
        public Dictionary<string, string> Values { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
    }

    /// <summary>One setting; its Value is stored under its path.</summary>
    public sealed class SettingValue<T>
    {
        private readonly Database db; private readonly string path; private readonly T fallback;
        internal SettingValue(Database database, string settingPath, T defaultValue) { db = database; path = settingPath; fallback = defaultValue; }
        public T Value
        {
            get => StandIn.CivilData.Of<SettingsCommandData>(db).Values.TryGetValue(path, out var s) ? (T)Convert.ChangeType(s, typeof(T), CultureInfo.InvariantCulture) : fallback;
            set
            {
                var data = StandIn.CivilData.Of<SettingsCommandData>(db);
                db.TransactionManager.TopTransaction?.Track(data);
                data.Values[path] = Convert.ToString(value, CultureInfo.InvariantCulture);
            }
        }
    }

    /// <summary>A setting of a command settings object, read and written through Value.</summary>
    public sealed class SettingText
    {
        private readonly DBObject owner; private readonly Func<string> get; private readonly Action<string> set;
        internal SettingText(DBObject o, Func<string> g, Action<string> s) { owner = o; get = g; set = s; }
        public string Value { get => get(); set { owner.Database?.TransactionManager.TopTransaction?.Track(owner); set(value); } }
    }

    public partial class SettingsRoot
    {
        /// <summary>
        /// The settings of one kind: the drawing's settings object when the kind is a drawing object, else the settings of one
        /// command (a class with a constructor taking the drawing).
        /// </summary>
        public T GetSettings<T>() where T : class =>
            typeof(DBObject).IsAssignableFrom(typeof(T))
                ? (T)typeof(StandIn.CivilData).GetMethod("Of", BindingFlags.Static | BindingFlags.NonPublic).MakeGenericMethod(typeof(T)).Invoke(null, new object[] { db })
                : (T)Activator.CreateInstance(typeof(T), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { db }, CultureInfo.InvariantCulture);
        /// <summary>The numbers new line and curve tags start from (Creation.LinesStartingNumber, CurvesStartingNumber).</summary>
        public object TagSettings => new TagSettingsValues(db);
        /// <summary>The id of the data shortcut project the drawing is associated with ("" for none).</summary>
        public string AssociateShortcutProjectId { get => new SettingValue<string>(db, "AssociateShortcutProjectId", "").Value; set => new SettingValue<string>(db, "AssociateShortcutProjectId", "").Value = value; }

        public sealed class TagSettingsValues
        {
            internal TagSettingsValues(Database db) { Creation = new TagCreation(db); }
            public TagCreation Creation { get; }
        }

        public sealed class TagCreation
        {
            private readonly SettingValue<int> lines, curves;
            internal TagCreation(Database db) { lines = new SettingValue<int>(db, "TagSettings.Creation.LinesStartingNumber", 1); curves = new SettingValue<int>(db, "TagSettings.Creation.CurvesStartingNumber", 1); }
            public int LinesStartingNumber { get => lines.Value; set => lines.Value = value; }
            public int CurvesStartingNumber { get => curves.Value; set => curves.Value = value; }
        }
    }
}
