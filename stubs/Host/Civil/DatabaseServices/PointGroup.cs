// Host stand-in: Autodesk.Civil.DatabaseServices.PointGroup, part of the civil add-on: a named group of points
// chosen by its query (numbers and ranges "1-5,10,>100,<3", raw and full descriptions with * and ? wildcards).
// Membership is worked out from the drawing's points whenever it is asked for. The COM side (AeccPointGroup) is
// the same object.
using System;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PointGroup : DBObject, Autodesk.AECC.Interop.Land.AeccPointGroup
    {
        /// <summary>Stand-in only: the name of the group every drawing holds, of every point; it is listed last.</summary>
        internal const string AllPoints = "_All Points";
        internal static System.Collections.Generic.List<PointGroup> Listed(Database db) => db.Live<PointGroup>().OrderBy(g => g.Name == AllPoints).ToList();
        public string Name { get; set; } = "";
        public string IncludeNumbers { get; set; } = "";
        public string IncludeRawDescriptions { get; set; } = "";
        public string IncludeFullDescriptions { get; set; } = "";
        /// <summary>The styles the group gives its points (Null for none).</summary>
        public ObjectId PointStyleId { get; set; }
        public ObjectId PointLabelStyleId { get; set; }

        public bool Includes(CogoPoint p) =>
            NumberFits(IncludeNumbers, p.PointNumber) || TextFits(IncludeRawDescriptions, p.RawDescription) || TextFits(IncludeFullDescriptions, p.FullDescription);

        public uint[] GetPointNumbers() => Database.Live<CogoPoint>().Where(Includes).Select(p => p.PointNumber).OrderBy(n => n).ToArray();
        public void SetQuery(StandardPointGroupQuery query)
        {
            IncludeNumbers = query.IncludeNumbers ?? ""; IncludeRawDescriptions = query.IncludeRawDescriptions ?? ""; IncludeFullDescriptions = query.IncludeFullDescriptions ?? "";
        }
        /// <summary>Membership follows the query at once; Update has nothing left to do.</summary>
        public void Update() { }

        int[] Autodesk.AECC.Interop.Land.AeccPointGroup.Points() => GetPointNumbers().Select(n => (int)n).ToArray();
        object Autodesk.AECC.Interop.Land.AeccPointGroup.QueryBuilder => new Query(this);
        object Autodesk.AECC.Interop.Land.AeccPointGroup.PointStyle { get => PointStyleId.IsNull ? null : PointStyleId.Target; set => PointStyleId = FromAcadObject(value); }
        object Autodesk.AECC.Interop.Land.AeccPointGroup.PointLabelStyle { get => PointLabelStyleId.IsNull ? null : PointLabelStyleId.Target; set => PointLabelStyleId = FromAcadObject(value); }

        /// <summary>The group's query as the COM side edits it.</summary>
        public sealed class Query
        {
            private readonly PointGroup g;
            internal Query(PointGroup group) { g = group; }
            public string IncludeNumbers { get => g.IncludeNumbers; set => g.IncludeNumbers = value ?? ""; }
            public string IncludeRawDescriptions { get => g.IncludeRawDescriptions; set => g.IncludeRawDescriptions = value ?? ""; }
            public string IncludeFullDescriptions { get => g.IncludeFullDescriptions; set => g.IncludeFullDescriptions = value ?? ""; }
        }

        internal static bool NumberFits(string ranges, uint n)
        {
            foreach (var raw in (ranges ?? "").Split(','))
            {
                var r = raw.Trim(); if (r.Length == 0) continue;
                if (r.StartsWith(">")) { if (n > Num(r.Substring(1))) return true; continue; }
                if (r.StartsWith("<")) { if (n < Num(r.Substring(1))) return true; continue; }
                var ab = r.Split('-');
                if (ab.Length == 2 ? n >= Num(ab[0]) && n <= Num(ab[1]) : n == Num(r)) return true;
            }
            return false;
        }
        private static double Num(string s) => double.Parse(s.Trim(), CultureInfo.InvariantCulture);
        private static bool TextFits(string patterns, string text) =>
            (patterns ?? "").Split(',').Select(p => p.Trim()).Where(p => p.Length > 0)
                .Any(p => Regex.IsMatch(text ?? "", "^" + Regex.Escape(p).Replace("\\*", ".*").Replace("\\?", ".") + "$", RegexOptions.IgnoreCase));
    }
}
