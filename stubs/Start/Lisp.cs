// The start program's LISP side: reads "(NAME arg ...)" into the typed values a LISP function receives, and
// prints what the function returns as the LISP reader would show it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace HostStart
{
    public static class Lisp
    {
        public sealed class Symbol { public Symbol(string n) { Name = n; } public string Name { get; } }
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>
        /// Reads one list. Atoms: "strings", integers, reals, nil, T, #handle (an entity of the active drawing),
        /// nested lists; a quote before a list is ignored; other words are symbols.
        /// </summary>
        public static List<object> Parse(string text)
        {
            int i = 0;
            Skip(text, ref i);
            if (i >= text.Length || text[i] != '(') throw new FormatException("expected (");
            return ReadList(text, ref i);
        }

        private static void Skip(string s, ref int i) { while (i < s.Length && (char.IsWhiteSpace(s[i]) || s[i] == '\'')) i++; }

        private static List<object> ReadList(string s, ref int i)
        {
            i++; var list = new List<object>();
            while (true)
            {
                Skip(s, ref i);
                if (i >= s.Length) throw new FormatException("missing )");
                if (s[i] == ')') { i++; return list; }
                list.Add(ReadAtom(s, ref i));
            }
        }

        private static object ReadAtom(string s, ref int i)
        {
            if (s[i] == '(') return ReadList(s, ref i);
            if (s[i] == '"')
            {
                var sb = new StringBuilder(); i++;
                while (i < s.Length && s[i] != '"')
                {
                    if (s[i] == '\\' && i + 1 < s.Length) { i++; sb.Append(s[i] == 'n' ? '\n' : s[i] == 't' ? '\t' : s[i]); }
                    else sb.Append(s[i]);
                    i++;
                }
                i++;
                return sb.ToString();
            }
            int start = i;
            while (i < s.Length && !char.IsWhiteSpace(s[i]) && s[i] != '(' && s[i] != ')') i++;
            var w = s.Substring(start, i - start);
            if (w.Equals("nil", StringComparison.OrdinalIgnoreCase)) return null;
            if (w.Equals("T", StringComparison.OrdinalIgnoreCase)) return true;
            if (w.StartsWith("#")) return AcApp.DocumentManager.MdiActiveDocument.Database.TryGetObjectId(long.Parse(w.Substring(1), NumberStyles.HexNumber, Inv));
            if (int.TryParse(w, NumberStyles.Integer, Inv, out var n)) return n;
            if (double.TryParse(w, NumberStyles.Float, Inv, out var d)) return d;
            return new Symbol(w);
        }

        /// <summary>The arguments as a LISP function receives them: a list of 2 or 3 numbers with a real is a point.</summary>
        public static ResultBuffer ToResultBuffer(IEnumerable<object> args)
        {
            var rb = new ResultBuffer();
            foreach (var a in args) Add(rb, a);
            return rb;
        }

        private static void Add(ResultBuffer rb, object a)
        {
            switch (a)
            {
                case null: rb.Add(new TypedValue((int)LispDataType.Nil)); break;
                case bool _: rb.Add(new TypedValue((int)LispDataType.T_atom, true)); break;
                case string s: rb.Add(new TypedValue((int)LispDataType.Text, s)); break;
                case int n when n >= short.MinValue && n <= short.MaxValue: rb.Add(new TypedValue((int)LispDataType.Int16, (short)n)); break;
                case int n: rb.Add(new TypedValue(5010, n)); break;
                case double d: rb.Add(new TypedValue((int)LispDataType.Double, d)); break;
                case ObjectId id: rb.Add(new TypedValue((int)LispDataType.ObjectId, id)); break;
                case Symbol sym: rb.Add(new TypedValue((int)LispDataType.Text, sym.Name)); break;
                case List<object> l when (l.Count == 2 || l.Count == 3) && l.All(x => x is int || x is double) && l.Any(x => x is double):
                    var c = l.Select(x => Convert.ToDouble(x, Inv)).ToArray();
                    rb.Add(c.Length == 2 ? new TypedValue(5002, new Point2d(c[0], c[1])) : new TypedValue((int)LispDataType.Point3d, new Point3d(c[0], c[1], c[2])));
                    break;
                case List<object> l:
                    // the host passes -1 as the value of the list brackets; the plug-in's list readers test for it
                    rb.Add(new TypedValue((int)LispDataType.ListBegin, -1));
                    foreach (var x in l) Add(rb, x);
                    rb.Add(new TypedValue((int)LispDataType.ListEnd, -1));
                    break;
            }
        }

        /// <summary>A returned value as LISP prints it: a buffer of one value prints that value.</summary>
        public static string Print(object v)
        {
            switch (v)
            {
                case null: return "nil";
                case ResultBuffer rb:
                    var items = FromBuffer(rb.AsArray());
                    return items.Count == 1 ? PrintItem(items[0]) : "(" + string.Join(" ", items.Select(PrintItem)) + ")";
                case TypedValue tv: return PrintItem(FromBuffer(new[] { tv }).FirstOrDefault());
                default: return PrintItem(v);
            }
        }

        private static List<object> FromBuffer(TypedValue[] values)
        {
            var stack = new Stack<List<object>>(); var cur = new List<object>();
            foreach (var tv in values)
            {
                switch (tv.TypeCode)
                {
                    case (short)LispDataType.ListBegin: stack.Push(cur); cur = new List<object>(); break;
                    case (short)LispDataType.ListEnd: var done = cur; cur = stack.Count > 0 ? stack.Pop() : new List<object>(); cur.Add(done); break;
                    case (short)LispDataType.Nil: cur.Add(null); break;
                    case (short)LispDataType.T_atom: cur.Add(true); break;
                    // a value sent as a real reaches LISP as a real, whatever .NET type it was given in
                    case (short)LispDataType.Double: cur.Add(double.TryParse(Convert.ToString(tv.Value, Inv), NumberStyles.Float, Inv, out var d) ? (object)d : tv.Value); break;
                    default: cur.Add(tv.Value); break;
                }
            }
            while (stack.Count > 0) { var done = cur; cur = stack.Pop(); cur.Add(done); }
            return cur;
        }

        private static string PrintItem(object v)
        {
            switch (v)
            {
                case null: return "nil";
                case bool b: return b ? "T" : "nil";
                case string s: return "\"" + s.Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\n", "\\n") + "\"";
                case double d: return d.ToString("0.0#####", Inv);
                case float f: return f.ToString("0.0#####", Inv);
                case short _: case int _: case long _: return Convert.ToString(v, Inv);
                case ObjectId id: return id.IsNull ? "nil" : "<Entity name: " + id.Handle + ">";
                case Point3d p: return "(" + PrintItem(p.X) + " " + PrintItem(p.Y) + " " + PrintItem(p.Z) + ")";
                case Point2d p: return "(" + PrintItem(p.X) + " " + PrintItem(p.Y) + ")";
                case List<object> l: return "(" + string.Join(" ", l.Select(PrintItem)) + ")";
                case ResultBuffer rb: return Print(rb);
                case TypedValue tv: return Print(tv);
                default: return Convert.ToString(v, Inv);
            }
        }
    }
}
