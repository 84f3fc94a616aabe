// Host stand-in: the editor. Prompts are answered from the command line the session reads (see README.md,
// "Answering prompts"); messages go to standard output.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.EditorInput
{
    /// <summary>
    /// Prompts in this stub read typed lines from the command line instead of letting the user pick
    /// on screen: each Get method prints the options' text, tries the line as a point, handle,
    /// number or keyword, and asks again on bad input. SelectionFilter tests objects in managed
    /// code against only the DXF groups named in its summary.
    /// </summary>
    public enum PromptStatus { Cancel = -5002, None = 5000, Error = -5001, Keyword = -5005, OK = 5100, Other = 5028 }

    public partial class Keyword
    {
        internal Keyword(string global) { GlobalName = global; }
        public string GlobalName { get; }
    }

    public partial class KeywordCollection : IEnumerable<Keyword>
    {
        private readonly List<Keyword> items = new List<Keyword>();
        public void Add(string globalName) => items.Add(new Keyword(globalName));
        /// <summary>
        /// The local name is ignored in this stub, as is the display name in the next overload, so
        /// both prompts and matching use only the global name. AutoCAD matches what the user types
        /// against the local name and shows the display name.
        /// </summary>
        public void Add(string globalName, string localName) => items.Add(new Keyword(globalName));
        public void Add(string globalName, string localName, string displayName) => items.Add(new Keyword(globalName));
        public string Default { get; set; }
        public int Count => items.Count;
        internal string Match(string input) => items.Select(k => k.GlobalName).FirstOrDefault(k => k.Equals(input, StringComparison.OrdinalIgnoreCase) || (input.Length > 0 && k.StartsWith(input, StringComparison.OrdinalIgnoreCase)));
        public IEnumerator<Keyword> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
        public override string ToString() => items.Count == 0 ? "" : " [" + string.Join("/", items.Select(k => k.GlobalName)) + "]";
    }

    public abstract partial class PromptOptions
    {
        protected PromptOptions(string message) { Message = message; }
        public string Message { get; set; }
        public bool AppendKeywordsToMessage { get; set; } = true;
        public KeywordCollection Keywords { get; } = new KeywordCollection();
        internal string Text => Message + (AppendKeywordsToMessage ? Keywords.ToString() : "") + ": ";
    }

    public partial class PromptEntityOptions : PromptOptions
    {
        private readonly List<(Type type, bool exact)> allowed = new List<(Type, bool)>();
        private string reject = "Invalid selection";
        public PromptEntityOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
        /// <summary>
        /// This is stored but never read. GetEntity accepts entities on locked layers, whereas
        /// AutoCAD rejects them unless this is true.
        /// </summary>
        public bool AllowObjectOnLockedLayer { get; set; }
        public void SetRejectMessage(string message) => reject = message;
        /// <summary>
        /// Nothing checks that SetRejectMessage was called first. AutoCAD throws if an allowed
        /// class is added before a reject message is set.
        /// </summary>
        public void AddAllowedClass(Type type, bool exactMatch) => allowed.Add((type, exactMatch));
        internal string RejectMessage => reject;
        internal bool Allows(DBObject o) => allowed.Count == 0 || allowed.Any(a => a.exact ? o.GetType() == a.type : a.type.IsInstanceOfType(o));
    }

    public partial class PromptPointOptions : PromptOptions
    {
        public PromptPointOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
        public bool UseBasePoint { get; set; }
        public Point3d BasePoint { get; set; }
        public bool UseDashedLine { get; set; }
    }

    public partial class PromptCornerOptions : PromptPointOptions
    {
        public PromptCornerOptions(string message, Point3d basePoint) : base(message) { BasePoint = basePoint; UseBasePoint = true; }
    }

    public partial class PromptStringOptions : PromptOptions
    {
        public PromptStringOptions(string message) : base(message) { }
        public bool AllowSpaces { get; set; }
        public string DefaultValue { get; set; } = "";
        public bool UseDefaultValue { get; set; }
    }

    public partial class PromptDoubleOptions : PromptOptions
    {
        public PromptDoubleOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
        public bool AllowNegative { get; set; } = true;
        public bool AllowZero { get; set; } = true;
        public double DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public partial class PromptIntegerOptions : PromptOptions
    {
        public PromptIntegerOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
        public bool AllowNegative { get; set; } = true;
        public bool AllowZero { get; set; } = true;
        public int DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public partial class PromptKeywordOptions : PromptOptions
    {
        public PromptKeywordOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
    }

    public partial class PromptSelectionOptions
    {
        public string MessageForAdding { get; set; } = "Select objects";
        public string MessageForRemoval { get; set; } = "Remove objects";
        public bool AllowDuplicates { get; set; }
        public bool SingleOnly { get; set; }
        public bool SinglePickInSpace { get; set; }
        public bool RejectObjectsOnLockedLayers { get; set; }
        public KeywordCollection Keywords { get; } = new KeywordCollection();
    }

    public partial class PromptResult
    {
        internal PromptResult(PromptStatus status, string text) { Status = status; StringResult = text; }
        public PromptStatus Status { get; }
        public string StringResult { get; }
    }

    public partial class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus status, string text, ObjectId id, Point3d picked) : base(status, text) { ObjectId = id; PickedPoint = picked; }
        public ObjectId ObjectId { get; }
        public Point3d PickedPoint { get; }
    }

    public partial class PromptPointResult : PromptResult
    {
        internal PromptPointResult(PromptStatus status, string text, Point3d value) : base(status, text) { Value = value; }
        public Point3d Value { get; }
    }

    public partial class PromptDoubleResult : PromptResult
    {
        internal PromptDoubleResult(PromptStatus status, string text, double value) : base(status, text) { Value = value; }
        public double Value { get; }
    }

    public partial class PromptIntegerResult : PromptResult
    {
        internal PromptIntegerResult(PromptStatus status, string text, int value) : base(status, text) { Value = value; }
        public int Value { get; }
    }

    public partial class PromptSelectionResult
    {
        internal PromptSelectionResult(PromptStatus status, SelectionSet value) { Status = status; Value = value; }
        public PromptStatus Status { get; }
        public SelectionSet Value { get; }
    }

    public partial class SelectedObject
    {
        internal SelectedObject(ObjectId id) { ObjectId = id; }
        public ObjectId ObjectId { get; }
    }

    public partial class SelectionSet : IEnumerable<SelectedObject>
    {
        private readonly List<ObjectId> ids;
        internal SelectionSet(IEnumerable<ObjectId> list) { ids = list.ToList(); }
        public static SelectionSet FromObjectIds(ObjectId[] ids) => new SelectionSet(ids);
        public int Count => ids.Count;
        public SelectedObject this[int i] => new SelectedObject(ids[i]);
        public ObjectId[] GetObjectIds() => ids.ToArray();
        public IEnumerator<SelectedObject> GetEnumerator() => ids.Select(i => new SelectedObject(i)).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>
    /// A selection filter of DXF groups: 0 (DXF name, with * and ? wildcards and comma lists), 8 (layer),
    /// 2 (block name), 6 (line type), 7 (text style), 3 (dimension style), 62 (colour index), 38 (elevation),
    /// 1001 (extended data application) and the -4 operators &lt;OR, &lt;AND, &lt;NOT, &lt;XOR with their closers,
    /// and the relational operators (&lt;, &lt;=, &gt;, &gt;=, =, !=, /=, &lt;&gt;, *) that compare the number of the group after them.
    /// </summary>
    public partial class SelectionFilter
    {
        private readonly TypedValue[] list;
        private static readonly string[] relational = { "<", "<=", ">", ">=", "=", "!=", "/=", "<>", "*" };
        public SelectionFilter(TypedValue[] values) { list = values ?? new TypedValue[0]; }
        public TypedValue[] GetFilter() => list;
        internal bool Matches(DBObject o)
        {
            int i = 0;
            return All(o, ref i, "AND", null);
        }
        private bool All(DBObject o, ref int i, string op, string closer)
        {
            var results = new List<bool>();
            while (i < list.Length)
            {
                var tv = list[i++];
                if (tv.TypeCode == (short)DxfCode.Operator)
                {
                    var s = Convert.ToString(tv.Value).Trim().ToUpperInvariant();
                    if (relational.Contains(s)) { if (i < list.Length) results.Add(Compare(o, s, list[i++])); }
                    else if (s.StartsWith("<")) results.Add(All(o, ref i, s.Substring(1), s.Substring(1) + ">"));
                    else if (s.EndsWith(">")) break;
                    continue;
                }
                results.Add(Test(o, tv));
            }
            switch (op)
            {
                case "OR": return results.Any(r => r);
                case "NOT": return !results.All(r => r);
                case "XOR": return results.Count(r => r) == 1;
                default: return results.All(r => r);
            }
        }
        private static bool Test(DBObject o, TypedValue tv)
        {
            var v = Convert.ToString(tv.Value, CultureInfo.InvariantCulture);
            switch (tv.TypeCode)
            {
                case (short)DxfCode.Start: return Wild(v, o.ObjectId.IsNull ? RXClass.GetClass(o.GetType()).DxfName : o.ObjectId.ObjectClass.DxfName);
                case (short)DxfCode.LayerName: return o is Entity e && Wild(v, e.Layer);
                case (short)DxfCode.BlockName: return o is BlockReference b && Wild(v, b.Name);
                case (short)DxfCode.LinetypeName: return o is Entity l && Wild(v, l.Linetype);
                case (short)DxfCode.TextStyleName: return TextStyle(o) is string ts && Wild(v, ts);
                // This is always false in this stub, so a dimension style group matches no object.
                // AutoCAD compares it with the dimension's style name.
                case (short)DxfCode.DimStyleName: return false;
                case (short)DxfCode.Color: return o is Entity c && c.ColorIndex.ToString(CultureInfo.InvariantCulture) == v;
                case (short)DxfCode.Elevation: return Compare(o, "=", tv);
                case (short)DxfCode.ExtendedDataRegAppName: return o.XDataByApp.ContainsKey(v);
                // Any group not listed above passes every object in this stub instead of being
                // tested as AutoCAD does.
                default: return true;
            }
        }
        /// <summary>The text style name of a text, Nothing for other objects.</summary>
        private static string TextStyle(DBObject o)
        {
            var id = o is DBText t ? t.TextStyleId : o is MText m ? m.TextStyleId : (ObjectId?)null;
            if (id == null) return null;
            return id.Value.IsNull ? "Standard" : (id.Value.GetObject(OpenMode.ForRead) as TextStyleTableRecord)?.Name;
        }
        /// <summary>Compares the object's number of a group (38: its Elevation) with the group's value.</summary>
        private static bool Compare(DBObject o, string op, TypedValue tv)
        {
            double value;
            if (tv.TypeCode == (short)DxfCode.Elevation && o.GetType().GetProperty("Elevation")?.GetValue(o) is double z) value = z;
            else if (tv.TypeCode == (short)DxfCode.Color && o is Entity e) value = e.ColorIndex;
            else return false;
            double x = Convert.ToDouble(tv.Value, CultureInfo.InvariantCulture);
            switch (op)
            {
                case "<": return value < x;
                case "<=": return value <= x;
                case ">": return value > x;
                case ">=": return value >= x;
                case "!=": case "/=": case "<>": return value != x;
                case "*": return true;
                default: return value == x;
            }
        }
        private static bool Wild(string pattern, string value) =>
            pattern.Split(',').Any(p => Regex.IsMatch(value ?? "", "^" + Regex.Escape(p.Trim()).Replace("\\*", ".*").Replace("\\?", ".") + "$", RegexOptions.IgnoreCase));
    }

    public partial class PointMonitorEventArgs : EventArgs
    {
        internal PointMonitorEventArgs(Point3d p) { Context = new InputPointContext(p); }
        public InputPointContext Context { get; }
    }

    public partial class InputPointContext
    {
        internal InputPointContext(Point3d p) { ComputedPoint = p; RawPoint = p; }
        public Point3d ComputedPoint { get; }
        public Point3d RawPoint { get; }
        /// <summary>The transient graphics drawn at the cursor while the prompt waits.</summary>
        public Autodesk.AutoCAD.GraphicsInterface.ViewportDraw DrawContext { get; } = new Autodesk.AutoCAD.GraphicsInterface.ViewportDraw();
    }

    public delegate void PointMonitorEventHandler(object sender, PointMonitorEventArgs e);

    /// <summary>
    /// The editor of a document. Each prompt prints its message and takes the next line of the command line:
    /// a point is "x,y[,z]", an entity a handle (hex, optionally "#") with an optional picked point after it, a
    /// selection handles separated by spaces (or "all"), a keyword its name; an empty line answers None,
    /// "*cancel*" or the end of the input Cancel.
    /// </summary>
    public partial class Editor
    {
        private readonly Document doc;
        internal Editor(Document d) { doc = d; }
        public Document Document => doc;
        public Matrix3d CurrentUserCoordinateSystem { get; set; } = Matrix3d.Identity;
        /// <summary>In model space the active viewport record; in a layout the viewport numbered CVPORT (1: paper space itself).</summary>
        public ObjectId CurrentViewportObjectId
        {
            get
            {
                var db = doc.Database;
                if (db.TileMode) return db.Live<ViewportTableRecord>().Select(r => r.ObjectId).FirstOrDefault();
                var v = db.LayoutViewport(Convert.ToInt32(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CVPORT")));
                return v.IsNull ? db.PaperSpaceVportId : v;
            }
        }
        /// <summary>
        /// This is fixed at true in this stub. AutoCAD reports false while a command or prompt is
        /// active.
        /// </summary>
        public bool IsQuiescent => true;
        public event PointMonitorEventHandler PointMonitor;
        public event EventHandler EnteringQuiescentState;
        internal void RaiseQuiescent() => EnteringQuiescentState?.Invoke(this, EventArgs.Empty);
        internal void RaisePointMonitor(Point3d p) => PointMonitor?.Invoke(this, new PointMonitorEventArgs(p));

        public void WriteMessage(string message) => StandIn.CommandLine.Write(message);
        public void WriteMessage(string format, params object[] args) => StandIn.CommandLine.Write(args == null || args.Length == 0 ? format : string.Format(format, args));

        private static string Ask(string prompt, out PromptStatus status)
        {
            var line = StandIn.CommandLine.ReadAnswer(prompt);
            if (line == null || line.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase)) { status = PromptStatus.Cancel; return null; }
            status = line.Trim().Length == 0 ? PromptStatus.None : PromptStatus.OK;
            return line.Trim();
        }

        internal static bool TryPoint(string s, out Point3d p)
        {
            p = Point3d.Origin;
            var parts = s.Split(',');
            if (parts.Length < 2 || parts.Length > 3) return false;
            var v = new double[3];
            for (int i = 0; i < parts.Length; i++) if (!double.TryParse(parts[i].Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out v[i])) return false;
            p = new Point3d(v[0], v[1], v[2]);
            return true;
        }

        private ObjectId IdOf(string s)
        {
            if (!long.TryParse(s.TrimStart('#'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out var h)) return ObjectId.Null;
            var id = doc.Database.TryGetObjectId(h);
            return id.IsNull || id.IsErased ? ObjectId.Null : id;
        }

        public PromptEntityResult GetEntity(string message) => GetEntity(new PromptEntityOptions(message));
        public PromptEntityResult GetEntity(PromptEntityOptions options)
        {
            while (true)
            {
                var s = Ask(options.Text, out var st);
                if (st == PromptStatus.Cancel) return new PromptEntityResult(st, "", ObjectId.Null, Point3d.Origin);
                if (st == PromptStatus.None) { if (options.AllowNone) return new PromptEntityResult(st, "", ObjectId.Null, Point3d.Origin); WriteMessage("\n*Invalid selection*\n"); continue; }
                var kw = options.Keywords.Match(s);
                if (kw != null && options.Keywords.Count > 0 && IdOf(s).IsNull) return new PromptEntityResult(PromptStatus.Keyword, kw, ObjectId.Null, Point3d.Origin);
                var parts = s.Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
                var id = IdOf(parts[0]);
                if (id.IsNull) { WriteMessage("\n" + options.RejectMessage + "\n"); continue; }
                var o = id.Target;
                if (!options.Allows(o)) { WriteMessage("\n" + options.RejectMessage + "\n"); continue; }
                Point3d picked;
                if (parts.Length < 2 || !TryPoint(parts[1].Trim(), out picked)) picked = (o as Entity)?.GeometricExtents.MinPoint ?? Point3d.Origin;
                return new PromptEntityResult(PromptStatus.OK, "", id, picked);
            }
        }

        public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));
        public PromptPointResult GetPoint(PromptPointOptions options)
        {
            while (true)
            {
                var s = Ask(options.Text, out var st);
                if (st == PromptStatus.Cancel) return new PromptPointResult(st, "", Point3d.Origin);
                if (st == PromptStatus.None) { if (options.AllowNone) return new PromptPointResult(st, "", Point3d.Origin); WriteMessage("\nInvalid point.\n"); continue; }
                if (TryPoint(s, out var p)) { RaisePointMonitor(p); return new PromptPointResult(PromptStatus.OK, "", p); }
                var kw = options.Keywords.Match(s);
                if (kw != null) return new PromptPointResult(PromptStatus.Keyword, kw, Point3d.Origin);
                WriteMessage("\nInvalid point.\n");
            }
        }
        /// <summary>
        /// This is handled as a plain point prompt. The rectangle AutoCAD drags from the base point
        /// while waiting is not drawn.
        /// </summary>
        public PromptPointResult GetCorner(PromptCornerOptions options) => GetPoint(options);

        public PromptResult GetString(string message) => GetString(new PromptStringOptions(message));
        public PromptResult GetString(PromptStringOptions options)
        {
            var s = StandIn.CommandLine.ReadAnswer(options.Text);
            if (s == null || s.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase)) return new PromptResult(PromptStatus.Cancel, "");
            if (s.Length == 0 && options.UseDefaultValue) s = options.DefaultValue;
            if (!options.AllowSpaces && s.Contains(" ")) s = s.Substring(0, s.IndexOf(' '));
            return new PromptResult(s.Length == 0 ? PromptStatus.None : PromptStatus.OK, s);
        }

        public PromptResult GetKeywords(PromptKeywordOptions options)
        {
            while (true)
            {
                var s = Ask(options.Text, out var st);
                if (st == PromptStatus.Cancel) return new PromptResult(st, "");
                if (st == PromptStatus.None) { if (options.Keywords.Default != null) return new PromptResult(PromptStatus.OK, options.Keywords.Default); if (options.AllowNone) return new PromptResult(st, ""); continue; }
                var kw = options.Keywords.Match(s);
                if (kw != null) return new PromptResult(PromptStatus.OK, kw);
                WriteMessage("\nInvalid option keyword.\n");
            }
        }

        public PromptDoubleResult GetDouble(string message) => GetDouble(new PromptDoubleOptions(message));
        public PromptDoubleResult GetDouble(PromptDoubleOptions options)
        {
            while (true)
            {
                var s = Ask(options.Text, out var st);
                if (st == PromptStatus.Cancel) return new PromptDoubleResult(st, "", 0);
                if (st == PromptStatus.None) { if (options.UseDefaultValue) return new PromptDoubleResult(PromptStatus.OK, "", options.DefaultValue); if (options.AllowNone) return new PromptDoubleResult(st, "", 0); continue; }
                if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out var d))
                {
                    if ((!options.AllowNegative && d < 0) || (!options.AllowZero && d == 0)) { WriteMessage("\nValue out of range.\n"); continue; }
                    return new PromptDoubleResult(PromptStatus.OK, "", d);
                }
                var kw = options.Keywords.Match(s);
                if (kw != null) return new PromptDoubleResult(PromptStatus.Keyword, kw, 0);
                WriteMessage("\nRequires numeric distance or two points.\n");
            }
        }

        public PromptIntegerResult GetInteger(string message) => GetInteger(new PromptIntegerOptions(message));
        public PromptIntegerResult GetInteger(PromptIntegerOptions options)
        {
            while (true)
            {
                var s = Ask(options.Text, out var st);
                if (st == PromptStatus.Cancel) return new PromptIntegerResult(st, "", 0);
                if (st == PromptStatus.None) { if (options.UseDefaultValue) return new PromptIntegerResult(PromptStatus.OK, "", options.DefaultValue); if (options.AllowNone) return new PromptIntegerResult(st, "", 0); continue; }
                // AllowNegative, AllowZero and Keywords are not checked here, so any integer is
                // accepted and a keyword is refused as a non-integer. AutoCAD rejects disallowed
                // negative or zero values and returns Keyword for a keyword.
                if (int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out var n)) return new PromptIntegerResult(PromptStatus.OK, "", n);
                WriteMessage("\nRequires an integer value.\n");
            }
        }

        private IEnumerable<ObjectId> Space() => doc.Database.OwnedBy(doc.Database.CurrentSpaceId).OfType<Entity>().Select(e => e.ObjectId);

        public PromptSelectionResult GetSelection() => GetSelection(new PromptSelectionOptions(), null);
        public PromptSelectionResult GetSelection(SelectionFilter filter) => GetSelection(new PromptSelectionOptions(), filter);
        public PromptSelectionResult GetSelection(PromptSelectionOptions options) => GetSelection(options, null);
        public PromptSelectionResult GetSelection(PromptSelectionOptions options, SelectionFilter filter)
        {
            var s = Ask(options.MessageForAdding + ": ", out var st);
            if (st != PromptStatus.OK) return new PromptSelectionResult(st == PromptStatus.None ? PromptStatus.Error : st, null);
            IEnumerable<ObjectId> ids = s.Equals("all", StringComparison.OrdinalIgnoreCase) ? Space() : s.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(IdOf).Where(i => !i.IsNull);
            if (filter != null) ids = ids.Where(i => filter.Matches(i.Target));
            if (!options.AllowDuplicates) ids = ids.Distinct();
            var list = ids.ToList();
            if (options.SingleOnly && list.Count > 1) list = list.Take(1).ToList();
            WriteMessage($"\n{list.Count} found\n");
            return list.Count == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(list));
        }

        public PromptSelectionResult SelectAll() => SelectAll(null);
        /// <summary>Every entity of the drawing (both spaces) that passes the filter.</summary>
        public PromptSelectionResult SelectAll(SelectionFilter filter)
        {
            var db = doc.Database;
            var ids = db.AllObjects.OfType<Entity>().Where(e => !e.IsErased && (e.OwnerId == db.ModelSpaceId || e.OwnerId == db.PaperSpaceId) && (filter == null || filter.Matches(e))).Select(e => e.ObjectId).ToList();
            return ids.Count == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(ids));
        }

        /// <summary>The entities of the current space whose extents meet the window.</summary>
        public PromptSelectionResult SelectCrossingWindow(Point3d corner1, Point3d corner2, SelectionFilter filter)
        {
            double x0 = Math.Min(corner1.X, corner2.X), x1 = Math.Max(corner1.X, corner2.X), y0 = Math.Min(corner1.Y, corner2.Y), y1 = Math.Max(corner1.Y, corner2.Y);
            var ids = Space().Where(i =>
            {
                var e = (Entity)i.Target; var x = e.GeometricExtents;
                // This tests only the extents box. An entity whose box meets the window but whose
                // geometry does not is still selected, unlike in AutoCAD, which tests the geometry
                // itself.
                return x.MaxPoint.X >= x0 && x.MinPoint.X <= x1 && x.MaxPoint.Y >= y0 && x.MinPoint.Y <= y1 && (filter == null || filter.Matches(e));
            }).ToList();
            return ids.Count == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(ids));
        }
        public PromptSelectionResult SelectCrossingWindow(Point3d corner1, Point3d corner2) => SelectCrossingWindow(corner1, corner2, null);

        private ObjectId[] implied = new ObjectId[0];
        public void SetImpliedSelection(ObjectId[] ids) => implied = ids ?? new ObjectId[0];
        public PromptSelectionResult SelectImplied() => implied.Length == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(implied));

        private ViewTableRecord view = new ViewTableRecord { Name = "*Current" };
        public ViewTableRecord GetCurrentView() => view;
        public void SetCurrentView(ViewTableRecord v) => view = v;
        public void SwitchToPaperSpace() => doc.Database.TileMode = false;
        public void SwitchToModelSpace() => doc.Database.TileMode = true;
        /// <summary>
        /// These four methods do nothing in this stub. In AutoCAD, UpdateScreen refreshes the
        /// display and Regen regenerates the drawing.
        /// </summary>
        public void TurnForcedPickOn() { }
        public void TurnForcedPickOff() { }
        public void UpdateScreen() { }
        public void Regen() { }
        /// <summary>Temporary graphics: the vector is reported on the command line.</summary>
        public void DrawVector(Point3d from, Point3d to, int color, bool highlighted) => WriteMessage($"\n[vector {from} -> {to} colour {color}]\n");
    }
}
