// Host stand-in: Autodesk.Civil.DatabaseServices.Part, part of the civil add-on: what pipes and structures share,
// their network, part family and size, data, reference alignment and surface and style.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Part : Entity
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public ObjectId NetworkId { get; set; }
        public ObjectId PartFamilyId { get; set; }
        public ObjectId PartSizeId { get; set; }
        public ObjectId RefAlignmentId { get; set; }
        public ObjectId RefSurfaceId { get; set; }
        public ObjectId RuleSetStyleId { get; set; }
        /// <summary>Persisted: data values that differ from the size's, and fields added to the part, by field name.</summary>
        [Persisted] internal Dictionary<string, string> DataValues { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public virtual PartType PartType { get => PartType.Pipe; set => throw new InvalidOperationException("a pipe is a pipe"); }
        public string NetworkName => (NetworkId.Target as Network)?.Name ?? "";
        /// <summary>Persisted: the size by name (a hand-made drawing names it; the drawing's parts lists are searched on first use).</summary>
        [Persisted] internal string SizeName { get; set; } = "";
        public PartSize Size
        {
            get
            {
                if (PartSizeId.Target is PartSize s) return s;
                if (SizeName.Length == 0 || Database == null) return null;
                s = PartsCatalogue.Lists(Database).SelectMany(l => l.Families).SelectMany(f => f.Sizes).FirstOrDefault(x => string.Equals(x.Name, SizeName, StringComparison.OrdinalIgnoreCase));
                if (s != null) { PartSizeId = s.ObjectId; PartFamilyId = s.OwnerId; }
                return s;
            }
        }
        public PartFamily Family => PartFamilyId.Target as PartFamily ?? Size?.Family;
        /// <summary>The family (also what late-bound COM callers ask for).</summary>
        public PartFamily PartFamily => Family;
        public string PartFamilyName => Family?.Name ?? "";
        public string PartSizeName => Size?.Name ?? "";

        /// <summary>The part's data: its size's fields with the part's own values, then the fields added to it. The same
        /// record is handed out while the part's data stays the same, so a field added through COM shows in it.</summary>
        private PartDataRecord live; private string liveKey;
        private string DataKey => PartSizeId.ToString() + "|" + string.Join(";", DataValues.OrderBy(kv => kv.Key).Select(kv => kv.Key + "=" + kv.Value));
        public PartDataRecord PartData
        {
            get
            {
                if (live != null && liveKey == DataKey) return live;
                var fields = Size == null ? new List<PartDataField>() : PartsCatalogue.Fields(Size).ToList();
                foreach (var f in fields) if (DataValues.TryGetValue(f.Name, out var v)) f.Value = Typed(v, f.Value);
                foreach (var kv in DataValues.Where(kv => fields.All(f => !string.Equals(f.Name, kv.Key, StringComparison.OrdinalIgnoreCase))))
                    fields.Add(new PartDataField { Name = kv.Key, Description = kv.Key, Value = kv.Value, Context = 0 });
                var rec = new PartDataRecord(fields);
                rec.Changed = r => { UpgradeOpen(); PartData = r; live = r; liveKey = DataKey; };
                live = rec; liveKey = DataKey;
                return rec;
            }
            set
            {
                var baseFields = Size == null ? new List<PartDataField>() : PartsCatalogue.Fields(Size).ToList();
                foreach (var f in value.Fields)
                {
                    var b = baseFields.FirstOrDefault(x => string.Equals(x.Name, f.Name, StringComparison.OrdinalIgnoreCase));
                    var text = Convert.ToString(f.Value, CultureInfo.InvariantCulture);
                    if (b != null && Convert.ToString(b.Value, CultureInfo.InvariantCulture) == text) DataValues.Remove(f.Name);
                    else DataValues[f.Name] = text;
                }
            }
        }
        private static object Typed(string text, object like) =>
            like is double && double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, out var d) ? d : (object)text;

        /// <summary>A number of the size's data in metres (the catalogue keeps millimetres), 0 when the size has none.</summary>
        internal double SizeMetres(int context) => PartData.Number(context) / 1000.0;

        /// <summary>Takes another family and size of the same domain.</summary>
        public void SwapPartFamilyAndSize(ObjectId familyId, ObjectId sizeId)
        {
            if (!(familyId.Target is PartFamily f) || !(sizeId.Target is PartSize s) || s.OwnerId != familyId) throw new ArgumentException("the size is not one of the family");
            if (Family != null && f.Domain != Family.Domain) throw new ArgumentException("the family is of another domain");
            UpgradeOpen();
            PartFamilyId = familyId; PartSizeId = sizeId; SizeName = s.Name;
            OnResized();
        }
        protected virtual void OnResized() { }
        /// <summary>The stand-in's parts lists carry no design rules, so applying them changes nothing.</summary>
        public void ApplyRules() { }

        internal Network Net => NetworkId.Target as Network;
        internal static string N(double d) => d.ToString("R", CultureInfo.InvariantCulture);
    }
}
