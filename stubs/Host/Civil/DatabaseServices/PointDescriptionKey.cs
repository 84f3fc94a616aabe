// Host stand-in: the civil add-on's point description keys. A key set (PointDescriptionKeySet) owns its keys; a
// key whose code fits the first word of a point's raw description gives the point its full description (the
// key's format, "$*" = the raw description, "$0".."$9" = its words) and, where it overrides them, its layer and
// styles. The COM side (AeccPointDescriptionKeySet, AeccPointDescriptionKey) is the same objects.
using System;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PointDescriptionKeySet : DBObject, AeccPointDescriptionKeySet
    {
        public string Name { get; set; } = "";
        internal PointDescriptionKey[] Keys => Database.OwnedBy(ObjectId).OfType<PointDescriptionKey>().ToArray();
        public AeccPointDescriptionKey this[string code] => Keys.FirstOrDefault(k => string.Equals(k.Code, code, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("there is no key " + code);
        public AeccPointDescriptionKey Add(string code)
        {
            if (string.IsNullOrEmpty(code) || Keys.Any(k => string.Equals(k.Code, code, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("the key " + code + " cannot be added");
            var k = new PointDescriptionKey { Code = code };
            Database.AddObject(k, ObjectId);
            return k;
        }
    }

    [OwnedBy(typeof(PointDescriptionKeySet))]
    public partial class PointDescriptionKey : DBObject, AeccPointDescriptionKey
    {
        public string Code { get; set; } = "";
        public string Format { get; set; } = "$*";
        public string Layer { get; set; } = "";
        public bool OverrideLayer { get; set; }
        public bool OverridePointStyle { get; set; }
        public bool OverrideScaleParameter { get; set; }
        public string PointLabelStyle { get; set; } = "";
        public ObjectId PointStyleId { get; set; }
        public IAeccPointStyle PointStyle { get => PointStyleId.Target as IAeccPointStyle; set => PointStyleId = value is DBObject o ? o.ObjectId : ObjectId.Null; }

        /// <summary>The first key of the drawing whose code fits the first word of a raw description.</summary>
        internal static PointDescriptionKey Match(Database db, string raw)
        {
            if (db == null || string.IsNullOrEmpty(raw)) return null;
            var word = raw.Split(' ')[0];
            return db.Live<PointDescriptionKeySet>().SelectMany(s => s.Keys)
                .FirstOrDefault(k => Regex.IsMatch(word, "^" + Regex.Escape(k.Code).Replace("\\*", ".*").Replace("\\?", ".") + "$", RegexOptions.IgnoreCase));
        }

        /// <summary>The full description the key makes of a raw description.</summary>
        internal string Apply(string raw)
        {
            if (string.IsNullOrEmpty(Format)) return raw;
            var words = raw.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            return Regex.Replace(Format.Replace("$*", raw), @"\$(\d)", m => { int i = m.Groups[1].Value[0] - '0'; return i < words.Length ? words[i] : ""; });
        }
    }
}
