// Host stand-in: the drawing file, a plain text format of the stand-in's own (see README.md, "Drawing files").
// An object is a line "TypeName [handle]" followed by indented "Property = value" lines; what is saved is
// every auto-property of the object (and those marked [Persisted]) whose type has a text form below.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>Stand-in only: saves a non-public property with the object.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    internal sealed class PersistedAttribute : Attribute { }

    /// <summary>Stand-in only: an object of this type written without an OwnerId belongs to the last object of the given type before it.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class OwnedByAttribute : Attribute
    {
        public OwnedByAttribute(Type owner) { Owner = owner; }
        public Type Owner { get; }
    }

    public static class DrawingFile
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        private static readonly Dictionary<Type, List<PropertyInfo>> propCache = new Dictionary<Type, List<PropertyInfo>>();

        /// <summary>A path as the code writes it (with backslashes) turned into one for this machine.</summary>
        public static string Normalize(string path) => path == null ? null : Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;

        internal static List<PropertyInfo> PersistedProperties(Type t)
        {
            lock (propCache)
            {
                if (propCache.TryGetValue(t, out var l)) return l;
                var chain = new List<Type>(); for (var x = t; x != null && x != typeof(object); x = x.BaseType) chain.Insert(0, x);
                l = new List<PropertyInfo>();
                foreach (var ty in chain)
                    foreach (var p in ty.GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly).OrderBy(p => p.MetadataToken))
                    {
                        if (p.GetIndexParameters().Length > 0 || p.GetSetMethod(true) == null || p.GetGetMethod(true) == null) continue;
                        bool marked = p.GetCustomAttribute<PersistedAttribute>() != null;
                        bool auto = ty.GetField("<" + p.Name + ">k__BackingField", BindingFlags.Instance | BindingFlags.NonPublic) != null;
                        if (!marked && !(auto && p.GetGetMethod() != null && p.GetSetMethod() != null)) continue;
                        if (!CanWrite(p.PropertyType)) continue;
                        if (p.Name == nameof(DBObject.ObjectId)) continue;
                        l.RemoveAll(q => q.Name == p.Name);
                        l.Add(p);
                    }
                propCache[t] = l;
                return l;
            }
        }

        private static bool CanWrite(Type t)
        {
            if (t == typeof(string) || t.IsPrimitive || t.IsEnum || t == typeof(Point3d) || t == typeof(Point2d) || t == typeof(Vector3d) || t == typeof(Vector2d)
                || t == typeof(Scale3d) || t == typeof(ObjectId) || t == typeof(Colors.Color) || t == typeof(TypedValue) || t == typeof(DateTime) || t == typeof(decimal)) return true;
            if (t.IsGenericType && (t.GetGenericTypeDefinition() == typeof(List<>))) return CanWrite(t.GetGenericArguments()[0]);
            if (t.IsGenericType && (t.GetGenericTypeDefinition() == typeof(Dictionary<,>) || t.GetGenericTypeDefinition() == typeof(SortedDictionary<,>)))
                return t.GetGenericArguments()[0] == typeof(string) && CanWrite(t.GetGenericArguments()[1]);
            return false;
        }

        // ---------- values ----------
        private static string Esc(string s) => s.Replace("\\", "\\\\").Replace("\n", "\\n").Replace("\r", "").Replace(";", "\\;").Replace("=", "\\=");
        private static string Unesc(string s)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\\' && i + 1 < s.Length) { i++; sb.Append(s[i] == 'n' ? '\n' : s[i]); }
                else sb.Append(s[i]);
            }
            return sb.ToString();
        }
        /// <summary>Splits at an unescaped separator.</summary>
        private static List<string> Split(string s, char sep)
        {
            var r = new List<string>(); var cur = new StringBuilder();
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\\' && i + 1 < s.Length) { cur.Append(s[i]).Append(s[i + 1]); i++; }
                else if (s[i] == sep) { r.Add(cur.ToString()); cur.Clear(); }
                else cur.Append(s[i]);
            }
            r.Add(cur.ToString());
            return r;
        }
        private static string N(double d) => d.ToString("R", Inv);

        internal static string ToText(object v, Type t)
        {
            if (v == null) return "";
            switch (v)
            {
                case string s: return Esc(s);
                case bool b: return b ? "True" : "False";
                case double d: return N(d);
                case float f: return N(f);
                case Point3d p: return N(p.X) + "," + N(p.Y) + "," + N(p.Z);
                case Point2d p: return N(p.X) + "," + N(p.Y);
                case Vector3d p: return N(p.X) + "," + N(p.Y) + "," + N(p.Z);
                case Vector2d p: return N(p.X) + "," + N(p.Y);
                case Scale3d p: return N(p.X) + "," + N(p.Y) + "," + N(p.Z);
                case ObjectId id: return id.IsNull ? "" : "#" + id.Handle;
                case Colors.Color c: return c.IsByLayer ? "ByLayer" : c.IsByBlock ? "ByBlock" : c.ColorMethod == Colors.ColorMethod.ByColor ? $"rgb {c.Red},{c.Green},{c.Blue}" : c.ColorIndex.ToString(Inv);
                case TypedValue tv: return tv.TypeCode + ":" + ToText(tv.Value, tv.Value?.GetType() ?? typeof(string));
                case DateTime dt: return dt.ToString("o", Inv);
                case Enum e: return e.ToString();
                case IFormattable f: return f.ToString(null, Inv);
            }
            if (v is IDictionary dict) return string.Join("; ", dict.Keys.Cast<object>().Select(k => Esc((string)k) + "=" + ToText(dict[k], t.GetGenericArguments()[1]).Replace(";", "\\;")));
            if (v is IList list) return string.Join("; ", list.Cast<object>().Select(x => ToText(x, t.GetGenericArguments()[0]).Replace(";", "\\;")));
            return Esc(v.ToString());
        }

        internal static object FromText(string s, Type t, Database db)
        {
            s = s.Trim();
            if (t == typeof(string)) return Unesc(s);
            if (t == typeof(bool)) return s.Equals("true", StringComparison.OrdinalIgnoreCase) || s == "1" || s.Equals("T", StringComparison.OrdinalIgnoreCase);
            if (t.IsEnum) return Enum.Parse(t, s, true);
            if (t == typeof(double)) return double.Parse(s, Inv);
            if (t.IsPrimitive || t == typeof(decimal)) return Convert.ChangeType(s, t, Inv);
            if (t == typeof(DateTime)) return DateTime.Parse(s, Inv, DateTimeStyles.RoundtripKind);
            if (t == typeof(Point3d) || t == typeof(Vector3d) || t == typeof(Scale3d) || t == typeof(Point2d) || t == typeof(Vector2d))
            {
                var c = s.Split(',').Select(x => double.Parse(x.Trim(), Inv)).ToArray();
                double z = c.Length > 2 ? c[2] : 0;
                if (t == typeof(Point3d)) return new Point3d(c[0], c[1], z);
                if (t == typeof(Vector3d)) return new Vector3d(c[0], c[1], z);
                if (t == typeof(Scale3d)) return new Scale3d(c[0], c[1], c.Length > 2 ? c[2] : 1);
                if (t == typeof(Point2d)) return new Point2d(c[0], c[1]);
                return new Vector2d(c[0], c[1]);
            }
            if (t == typeof(ObjectId)) return s.Length == 0 ? ObjectId.Null : new ObjectId(db, long.Parse(s.TrimStart('#'), NumberStyles.HexNumber));
            if (t == typeof(Colors.Color))
            {
                if (s.Equals("ByLayer", StringComparison.OrdinalIgnoreCase)) return Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256);
                if (s.Equals("ByBlock", StringComparison.OrdinalIgnoreCase)) return Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
                if (s.StartsWith("rgb", StringComparison.OrdinalIgnoreCase)) { var c = s.Substring(3).Split(',').Select(x => byte.Parse(x.Trim(), Inv)).ToArray(); return Colors.Color.FromRgb(c[0], c[1], c[2]); }
                return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, short.Parse(s, Inv));
            }
            if (t == typeof(TypedValue))
            {
                int i = s.IndexOf(':'); var code = int.Parse(s.Substring(0, i), Inv); var rest = s.Substring(i + 1);
                return new TypedValue(code, FromText(rest, TypeOfCode(code, rest), db));
            }
            if (t.IsGenericType && t.GetGenericTypeDefinition() == typeof(List<>))
            {
                var et = t.GetGenericArguments()[0]; var list = (IList)Activator.CreateInstance(t);
                if (s.Length > 0) foreach (var part in Split(s, ';')) list.Add(FromText(part.Replace("\\;", ";"), et, db));
                return list;
            }
            if (t.IsGenericType && (t.GetGenericTypeDefinition() == typeof(Dictionary<,>) || t.GetGenericTypeDefinition() == typeof(SortedDictionary<,>)))
            {
                var vt = t.GetGenericArguments()[1];
                var dict = (IDictionary)Activator.CreateInstance(t, StringComparer.OrdinalIgnoreCase);
                if (s.Length > 0)
                    foreach (var part in Split(s, ';'))
                    {
                        var kv = Split(part.Trim(), '=');
                        dict[Unesc(kv[0].Trim())] = FromText(string.Join("=", kv.Skip(1)).Replace("\\;", ";"), vt, db);
                    }
                return dict;
            }
            throw new FormatException("no text form for " + t.Name);
        }

        /// <summary>The value type of a DXF/LISP group code (for xdata and xrecords).</summary>
        private static Type TypeOfCode(int code, string text)
        {
            if ((code >= 10 && code <= 39) || (code >= 1010 && code <= 1013)) return typeof(Point3d);
            if ((code >= 40 && code <= 59) || (code >= 140 && code <= 149) || (code >= 1040 && code <= 1042) || code == (int)Runtime.LispDataType.Double) return typeof(double);
            if ((code >= 60 && code <= 79) || (code >= 170 && code <= 179) || code == 1070 || code == (int)Runtime.LispDataType.Int16) return typeof(short);
            if ((code >= 90 && code <= 99) || code == 1071 || code == 5010) return typeof(int);
            if ((code >= 330 && code <= 369) || code == (int)Runtime.LispDataType.ObjectId) return typeof(ObjectId);
            // Only code 290 reads back as a bool here, although DXF treats the whole range 290–299
            // as boolean flags; a value saved under codes 291–299 falls through and is restored as
            // its text.
            if (code == 290) return typeof(bool);
            return typeof(string);
        }

        // ---------- objects ----------
        internal static string Snapshot(DBObject o)
        {
            var sb = new StringBuilder();
            foreach (var p in PersistedProperties(o.GetType())) sb.Append(p.Name).Append(" = ").Append(ToText(p.GetValue(o), p.PropertyType)).Append('\n');
            sb.Append("~Erased = ").Append(o.IsErased).Append('\n');
            return sb.ToString();
        }

        internal static void Restore(DBObject o, string snapshot)
        {
            var props = PersistedProperties(o.GetType()).ToDictionary(p => p.Name, StringComparer.OrdinalIgnoreCase);
            foreach (var line in snapshot.Split('\n'))
            {
                int i = line.IndexOf(" = ", StringComparison.Ordinal); if (i < 0) continue;
                var name = line.Substring(0, i); var val = line.Substring(i + 3);
                if (name == "~Erased") { o.IsErased = bool.Parse(val); continue; }
                if (props.TryGetValue(name, out var p)) p.SetValue(o, FromText(val, p.PropertyType, o.Database));
            }
        }

        public static void Write(Database db, string fileName)
        {
            var sb = new StringBuilder();
            sb.Append("# drawing of the host stand-in: objects by handle, each with its saved properties\n");
            foreach (var o in db.AllObjects.Where(o => !o.IsErased))
            {
                sb.Append(TypeName(o.GetType())).Append(' ').Append(o.Handle).Append('\n');
                foreach (var p in PersistedProperties(o.GetType()))
                {
                    var v = p.GetValue(o);
                    if (v == null || (v is ICollection c && c.Count == 0)) continue;
                    sb.Append("  ").Append(p.Name).Append(" = ").Append(ToText(v, p.PropertyType)).Append('\n');
                }
            }
            File.WriteAllText(Normalize(fileName), sb.ToString());
        }

        private static Dictionary<string, Type> typesByName;
        private static string TypeName(Type t) => ByName().TryGetValue(t.Name, out var u) && u == t ? t.Name : t.FullName;
        private static Dictionary<string, Type> ByName()
        {
            if (typesByName != null) return typesByName;
            var all = typeof(DBObject).Assembly.GetTypes().Where(t => typeof(DBObject).IsAssignableFrom(t) && !t.IsAbstract).ToList();
            var d = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase);
            foreach (var g in all.GroupBy(t => t.Name, StringComparer.OrdinalIgnoreCase)) if (g.Count() == 1) d[g.Key] = g.First();
            foreach (var t in all) d[t.FullName] = t;
            return typesByName = d;
        }

        /// <summary>
        /// Reads a drawing. A drawing without a block table (a hand-made one) is read on top of the default
        /// drawing; its entities without an OwnerId go to model space, its table records to their table.
        /// </summary>
        public static void Read(Database db, string fileName)
        {
            var blocks = new List<(Type type, long handle, List<(string name, string value)> props, int line)>();
            int n = 0;
            foreach (var raw in File.ReadAllLines(fileName))
            {
                n++;
                if (raw.Trim().Length == 0 || raw.TrimStart().StartsWith("#")) continue;
                if (!char.IsWhiteSpace(raw[0]))
                {
                    var parts = raw.Trim().Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                    if (!ByName().TryGetValue(parts[0], out var t)) throw new FormatException($"{fileName}:{n}: unknown object type {parts[0]}");
                    long h = parts.Length > 1 ? long.Parse(parts[1].TrimStart('#'), NumberStyles.HexNumber) : 0;
                    blocks.Add((t, h, new List<(string, string)>(), n));
                }
                else
                {
                    int i = raw.IndexOf('=');
                    if (i < 0 || blocks.Count == 0) throw new FormatException($"{fileName}:{n}: expected 'Property = value'");
                    blocks[blocks.Count - 1].props.Add((raw.Substring(0, i).Trim(), raw.Substring(i + 1).Trim()));
                }
            }
            bool handMade = !blocks.Any(b => b.type == typeof(BlockTable));
            if (handMade)
            {
                var fresh = new Database(true, true);
                foreach (var o in fresh.AllObjects)
                {
                    // a drawing that holds its own "_All Points" group or "Standard" point style keeps that one
                    var name = (o as Autodesk.Civil.DatabaseServices.PointGroup)?.Name ?? (o as Autodesk.Civil.DatabaseServices.Styles.StyleBase)?.Name;
                    if (name != null && blocks.Any(b => b.type == o.GetType() && b.props.Any(p => p.name.Equals("Name", StringComparison.OrdinalIgnoreCase) && Unesc(p.value).Equals(name, StringComparison.OrdinalIgnoreCase)))) continue;
                    var copy = (DBObject)Activator.CreateInstance(o.GetType(), true); db.AddLoaded(copy, o.OwnerId.IsNull ? ObjectId.Null : new ObjectId(db, o.OwnerId.handle), o.Handle.Value); Restore(copy, Snapshot(o));
                }
                db.Clayer = new ObjectId(db, fresh.Clayer.handle);
            }
            var lastOfType = new Dictionary<Type, DBObject>();
            db.ReserveHandles(blocks.Select(b => b.handle).DefaultIfEmpty(0).Max());
            foreach (var b in blocks)
            {
                var o = (DBObject)Activator.CreateInstance(b.type, true);
                var props = PersistedProperties(b.type).ToDictionary(p => p.Name, StringComparer.OrdinalIgnoreCase);
                ObjectId owner = ObjectId.Null; bool ownerGiven = false;
                foreach (var (name, value) in b.props)
                {
                    if (!props.TryGetValue(name, out var p)) throw new FormatException($"{fileName}:{b.line}: {b.type.Name} has no saved property {name}");
                    object v;
                    try { v = FromText(value, p.PropertyType, db); } catch (System.Exception ex) when (!(ex is FormatException)) { throw new FormatException($"{fileName}:{b.line}: bad value for {name}: {value}", ex); }
                    if (name.Equals("OwnerId", StringComparison.OrdinalIgnoreCase)) { owner = (ObjectId)v; ownerGiven = true; } else p.SetValue(o, v);
                }
                if (!ownerGiven) owner = DefaultOwner(db, o, lastOfType);
                db.AddLoaded(o, owner, b.handle);
                for (var t = b.type; t != null && t != typeof(object); t = t.BaseType) lastOfType[t] = o;
            }
            // a layer that names no linetype gets the one a new layer gets (Continuous)
            foreach (var l in db.Live<LayerTableRecord>().Where(l => l.LinetypeObjectId.IsNull)) l.OnAdded();
            // a structure that names no sump depth keeps the one it is drawn with
            foreach (var s in db.Live<Autodesk.Civil.DatabaseServices.Structure>()) s.SumpDepth = s.SumpDepth;
        }

        private static ObjectId DefaultOwner(Database db, DBObject o, Dictionary<Type, DBObject> lastOfType)
        {
            var ob = o.GetType().GetCustomAttribute<OwnedByAttribute>();
            if (ob != null && lastOfType.TryGetValue(ob.Owner, out var parent)) return parent.ObjectId;
            switch (o)
            {
                case BlockTableRecord _: return db.BlockTableId;
                case LayerTableRecord _: return db.LayerTableId;
                case LinetypeTableRecord _: return db.LinetypeTableId;
                case TextStyleTableRecord _: return db.TextStyleTableId;
                case DimStyleTableRecord _: return db.DimStyleTableId;
                case RegAppTableRecord _: return db.RegAppTableId;
                case UcsTableRecord _: return db.UcsTableId;
                case ViewTableRecord _: return db.ViewTableId;
                case ViewportTableRecord _: return db.ViewportTableId;
                case Entity _: return db.ModelSpaceId;
                case SymbolTable _: return ObjectId.Null;
            }
            return ObjectId.Null;
        }
    }

    public partial class Database
    {
        internal void ReserveHandles(long upTo) => nextHandle = Math.Max(nextHandle, upTo + 1);

        /// <summary>Adds an object read from a file without running the add-time defaults.</summary>
        internal void AddLoaded(DBObject o, ObjectId owner, long handle)
        {
            if (handle == 0) handle = nextHandle;
            if (objects.ContainsKey(handle)) throw new FormatException("handle " + handle.ToString("X") + " is used twice (hand-made objects should use handles from 100)");
            nextHandle = Math.Max(nextHandle, handle + 1);
            objects[handle] = o;
            o.ObjectId = new ObjectId(this, handle);
            o.OwnerId = owner.IsNull ? owner : new ObjectId(this, owner.handle);
        }
    }
}
