// Host stand-in: the civil add-on's pipe network parts: parts lists (PartsList), part families (PartFamily), part
// sizes (PartSize) and the data of a part (PartDataRecord with its PartDataField values). The COM side
// (AeccPartList, AeccPartFamily, AeccPartSizeFilter, AeccPartDataRecord, AeccPartDataField) is served by the same
// objects. A drawing that has no parts list gets the small catalogue of PartsCatalogue the first time one is asked for.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    /// <summary>The data contexts of a part's sizes, as numbers the part data fields carry.</summary>
    public enum PartContextType
    {
        PipeInnerDiameter = 407,
        PipeInnerHeight = 402,
        PipeInnerWidth = 403,
        StructInnerDiameter = 411,
        StructInnerLength = 412,
        StructInnerWidth = 413,
    }

    public partial class PartDataField : AeccPartDataField
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public int Context { get; set; }
        public string ContextString => ((PartContextType)Context).ToString();
        public string Units { get; set; } = "";
        public string DataType { get; set; } = "String";
        public int Index { get; internal set; }
        /// <summary>The value; numbers are kept as doubles.</summary>
        public object Value { get; set; }
        internal PartDataField Copy() => (PartDataField)MemberwiseClone();

        public object Tag { get => Value; set => Value = value; }
        object AeccPartDataField.Index { get => Index; set => throw new NotSupportedException("Index is read-only"); }
        object AeccPartDataField.Type { get => DataType; set => DataType = Convert.ToString(value); }
        object AeccPartDataField.Usage { get => "Size"; set => throw new NotSupportedException(); }
        object AeccPartDataField.RawDataSource { get => Value; set => Value = value; }
        object AeccPartDataField.RefLookupPosition { get => Index; set => throw new NotSupportedException(); }
        string AeccPartDataField.ContextString { get => ContextString; set => throw new NotSupportedException("ContextString is read-only"); }
    }

    /// <summary>The data of a part or a part size: its fields in order.</summary>
    public partial class PartDataRecord : AeccPartDataRecord, IEnumerable
    {
        private readonly List<PartDataField> fields;
        /// <summary>Called when a field of a part's record is written through COM, to keep the part's values.</summary>
        internal Action<PartDataRecord> Changed;
        internal PartDataRecord(IEnumerable<PartDataField> f) { fields = f.Select(x => x.Copy()).ToList(); for (int i = 0; i < fields.Count; i++) fields[i].Index = i; }
        internal IReadOnlyList<PartDataField> Fields => fields;

        public PartDataField[] GetAllDataFields() => fields.ToArray();
        /// <summary>The field of a context (a PartContextType or its number) or of a name; an unknown one is an error.</summary>
        public PartDataField GetDataFieldBy(object contextOrName) => Lookup(contextOrName) ?? throw new ArgumentException("the part has no data field " + contextOrName);
        internal PartDataField Lookup(object key)
        {
            if (key is string s && !double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, out _))
                return fields.FirstOrDefault(f => string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase) || string.Equals(f.Description, s, StringComparison.OrdinalIgnoreCase));
            int c = Convert.ToInt32(key, CultureInfo.InvariantCulture);
            return fields.FirstOrDefault(f => f.Context == c);
        }
        internal double Number(object key) => Convert.ToDouble(Lookup(key)?.Value ?? 0.0, CultureInfo.InvariantCulture);

        // ---- COM face ----
        public double Count { get => fields.Count; set => throw new NotSupportedException("Count is read-only"); }
        public AeccPartDataField Item(object i) => i is string ? GetDataFieldBy(i) : fields[Convert.ToInt32(i)];
        public AeccPartDataField FindByContext(object context) => GetDataFieldBy(context);
        public AeccPartDataField Find(string name) => GetDataFieldBy(name);
        /// <summary>Adds a field (the host's user data on a part): a description with a value.</summary>
        public void Append(string description, double value)
        {
            fields.Add(new PartDataField { Name = description, Description = description, Value = value, DataType = "Double", Index = fields.Count });
            Changed?.Invoke(this);
        }
        IEnumerator IEnumerable.GetEnumerator() => fields.GetEnumerator();
    }

    [OwnedBy(typeof(PartsList))]
    public partial class PartFamily : DBObject, AeccPartFamily
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public DomainType Domain { get; set; }
        /// <summary>Persisted: the family's identity, the same in every drawing that has it.</summary>
        public string Guid { get; set; } = "";
        /// <summary>Persisted: "Circular" or "Rectangular" pipes; "Cylindrical", "Rectangular" or "Null" structures.</summary>
        public string Shape { get; set; } = "Circular";
        public string Material { get; set; } = "";
        public List<PartSize> Sizes => Database.OwnedBy(ObjectId).OfType<PartSize>().ToList();
        public int PartSizeCount => Sizes.Count;
        public ObjectId this[int index] => Sizes[index].ObjectId;
        public PartsList PartsList => OwnerId.Target as PartsList;

        string AeccPartFamily.Name { get => Name; set => Name = value; }
        string AeccPartFamily.Guid { get => Guid; set => Guid = value; }
        AeccPipeNetworkDomain AeccPartFamily.Domain { get => Domain == DomainType.Pipe ? AeccPipeNetworkDomain.aeccDomPipe : AeccPipeNetworkDomain.aeccDomStructure; set => throw new NotSupportedException(); }
        public AeccPartSizeFilters SizeFilters => new StandIn.ComSizeFilters(Sizes);
        object AeccPartFamily.ObjectID { get => ObjectId.OldId; set => throw new NotSupportedException(); }
        object AeccPartFamily.Handle { get => Handle.ToString(); set => throw new NotSupportedException(); }
        object AeccPartFamily.ObjectName { get => "AeccDbPartFamily"; set => throw new NotSupportedException(); }
        object AeccPartFamily.OwnerID { get => OwnerId.OldId; set => throw new NotSupportedException(); }
        object AeccPartFamily.Type { get => Shape; set => throw new NotSupportedException(); }
        /// <summary>
        /// Document always gives the drawing that is active at the time of the call, even for a
        /// family held by another open drawing. In the host, an object's Document is the drawing
        /// that holds it. PartsList and PartSize below do the same.
        /// </summary>
        object AeccPartFamily.Document { get => StandIn.Com.DocumentOf(AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument); set => throw new NotSupportedException(); }
    }

    public partial class PartsList : DBObject, AeccPartList
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public List<PartFamily> Families => Database.OwnedBy(ObjectId).OfType<PartFamily>().ToList();
        public ObjectIdCollection GetPartFamilyIdsByDomain(DomainType domain) => new ObjectIdCollection(Families.Where(f => f.Domain == domain).Select(f => f.ObjectId).ToArray());

        string AeccPartList.Name { get => Name; set => Name = value; }
        double AeccPartList.Count { get => Families.Count; set => throw new NotSupportedException(); }
        AeccPartFamily AeccPartList.Item(object x) => x is string s ? Families.First(f => string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase)) : Families[Convert.ToInt32(x)];
        object AeccPartList.Description { get => Description; set => Description = Convert.ToString(value); }
        object AeccPartList.ObjectID { get => ObjectId.OldId; set => throw new NotSupportedException(); }
        object AeccPartList.Handle { get => Handle.ToString(); set => throw new NotSupportedException(); }
        object AeccPartList.ObjectName { get => "AeccDbPartList"; set => throw new NotSupportedException(); }
        object AeccPartList.OwnerID { get => OwnerId.OldId; set => throw new NotSupportedException(); }
        object AeccPartList.CreatedBy { get => ""; set => throw new NotSupportedException(); }
        object AeccPartList.Application { get => StandIn.Com.Application; set => throw new NotSupportedException(); }
        object AeccPartList.Document { get => StandIn.Com.DocumentOf(AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument); set => throw new NotSupportedException(); }
    }

    /// <summary>The parts lists of a drawing, as ids.</summary>
    public partial class PartsListCollection : IEnumerable
    {
        private readonly List<ObjectId> ids;
        internal PartsListCollection(Database db) { ids = PartsCatalogue.Lists(db).Select(l => l.ObjectId).ToList(); }
        public int Count => ids.Count;
        public ObjectId this[int i] => ids[i];
        public ObjectId this[string name] => ids.First(i => string.Equals(((PartsList)i.Target).Name, name, StringComparison.OrdinalIgnoreCase));
        public IEnumerator GetEnumerator() => ids.GetEnumerator();
    }

    /// <summary>
    /// Stand-in only: the small catalogue a drawing without parts lists gets, list "Standard": circular concrete
    /// pipes and PVC pipes, rectangular box culverts, cylindrical manholes, rectangular catch basins and the null
    /// structure. Sizes are in millimetres; the drawing's lengths are metres.
    /// </summary>
    internal static class PartsCatalogue
    {
        /// <summary>The fields every part of a domain has: context, name, description, units.</summary>
        private static readonly (int ctx, string name, string desc, string units)[] PipeFields =
        {
            (300, "PrtID", "Part Family Id", ""), (208, "PrtDsc", "Part Description", ""), (209, "Mat", "Material", ""),
            (401, "SFD", "Diameter", "mm"), (402, "SFH", "Height", "mm"), (403, "SFW", "Width", "mm"),
            (406, "WThk", "Wall Thickness", "mm"), (407, "PID", "Inner Diameter", "mm"), (408, "POD", "Outer Diameter", "mm"),
            (503, "ACMan", "Manning Coefficient", ""),
        };
        private static readonly (int ctx, string name, string desc, string units)[] StructureFields =
        {
            (300, "PrtID", "Part Family Id", ""), (208, "PrtDsc", "Part Description", ""), (209, "Mat", "Material", ""),
            (401, "SFD", "Diameter", "mm"), (411, "SID", "Inner Diameter", "mm"), (412, "SIL", "Inner Length", "mm"),
            (413, "SIW", "Inner Width", "mm"), (406, "WThk", "Wall Thickness", "mm"),
        };

        internal static IEnumerable<PartDataField> Fields(PartSize size)
        {
            var fam = size.Family;
            var defs = fam?.Domain == DomainType.Structure ? StructureFields : PipeFields;
            foreach (var d in defs)
            {
                object v;
                if (d.ctx == (int)AeccPartDataContext.aeccPartFamilyId) v = fam?.Guid ?? "";
                else if (d.ctx == (int)AeccPartDataContext.aeccDescription) v = size.Name;
                else if (d.ctx == (int)AeccPartDataContext.aeccMaterial) v = fam?.Material ?? "";
                else if (size.Data.TryGetValue(d.ctx.ToString(CultureInfo.InvariantCulture), out var s)) v = double.Parse(s, CultureInfo.InvariantCulture);
                else continue;
                yield return new PartDataField { Context = d.ctx, Name = d.name, Description = d.desc, Units = d.units, Value = v, DataType = v is double ? "Double" : "String" };
            }
        }

        /// <summary>The drawing's parts lists, the catalogue's when it has none.</summary>
        internal static List<PartsList> Lists(Database db)
        {
            var l = db.Live<PartsList>().ToList();
            // When the drawing has no parts list, this read adds the "Standard" list, its families
            // and sizes to the database and returns it, so a plain query changes the drawing. The
            // host adds no parts list on its own when one is asked for.
            if (l.Count > 0) return l;
            var list = new PartsList { Name = "Standard", Description = "Stand-in catalogue" };
            db.AddObject(list, ObjectId.Null);
            Family(db, list, "Concrete Pipe", DomainType.Pipe, "Circular", "Reinforced Concrete", "B1B2C3D4-0001-4000-8000-000000000001", 0.013,
                (300, 300, 0, 50), (375, 375, 0, 56), (450, 450, 0, 63), (600, 600, 0, 75));
            Family(db, list, "PVC Pipe", DomainType.Pipe, "Circular", "PVC", "B1B2C3D4-0002-4000-8000-000000000002", 0.010,
                (150, 150, 0, 8), (200, 200, 0, 10), (250, 250, 0, 12));
            Family(db, list, "Concrete Box Culvert", DomainType.Pipe, "Rectangular", "Reinforced Concrete", "B1B2C3D4-0003-4000-8000-000000000003", 0.013,
                (600, 600, 900, 150), (900, 900, 1200, 200));
            Family(db, list, "Concentric Cylindrical Structure", DomainType.Structure, "Cylindrical", "Reinforced Concrete", "B1B2C3D4-0004-4000-8000-000000000004", 0,
                (1050, 0, 0, 100), (1200, 0, 0, 125), (1500, 0, 0, 150));
            Family(db, list, "Rectangular Catch Basin", DomainType.Structure, "Rectangular", "Reinforced Concrete", "B1B2C3D4-0005-4000-8000-000000000005", 0,
                (600, 600, 900, 100));
            Family(db, list, "Null Structure", DomainType.Structure, "Null", "", "B1B2C3D4-0006-4000-8000-000000000006", 0, (0, 0, 0, 0));
            return new List<PartsList> { list };
        }

        /// <summary>A family with sizes (diameter or height, inner height, inner width, wall thickness) in mm.</summary>
        private static void Family(Database db, PartsList list, string name, DomainType domain, string shape, string material, string guid, double manning,
            params (double dia, double height, double width, double wall)[] sizes)
        {
            var f = new PartFamily { Name = name, Domain = domain, Shape = shape, Material = material, Guid = guid, Description = name };
            db.AddObject(f, list.ObjectId);
            foreach (var s in sizes)
            {
                var d = new Dictionary<string, double>();
                if (domain == DomainType.Pipe && shape == "Circular") { d["401"] = s.dia; d["407"] = s.dia; d["408"] = s.dia + 2 * s.wall; }
                else if (domain == DomainType.Pipe) { d["402"] = s.height; d["403"] = s.width; }
                else if (shape == "Cylindrical") { d["401"] = s.dia; d["411"] = s.dia; }
                else if (shape == "Rectangular") { d["412"] = s.height; d["413"] = s.width; }
                d["406"] = s.wall;
                if (manning > 0) d["503"] = manning;
                string sizeName = shape == "Null" ? "Null Structure" :
                    domain == DomainType.Pipe ? (shape == "Circular" ? $"{s.dia:0} mm {name}" : $"{s.width:0} x {s.height:0} mm {name}") :
                    (shape == "Cylindrical" ? $"{s.dia:0} mm dia {name}" : $"{s.width:0} x {s.height:0} mm {name}");
                var size = new PartSize { Name = sizeName };
                foreach (var kv in d) size.Data[kv.Key] = kv.Value.ToString("R", CultureInfo.InvariantCulture);
                db.AddObject(size, f.ObjectId);
            }
        }
    }
}

namespace Autodesk.Civil.DatabaseServices.Styles
{
    [OwnedBy(typeof(PartFamily))]
    public partial class PartSize : DBObject, AeccPartSizeFilter
    {
        public string Name { get; set; } = "";
        /// <summary>Persisted: the size's data, context number = value (numbers in the catalogue's units, mm).</summary>
        [Persisted] internal Dictionary<string, string> Data { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public ObjectId RulesStyleId { get; set; }
        public PartFamily Family => OwnerId.Target as PartFamily;
        /// <summary>The size's data: the family's fields with this size's values.</summary>
        public PartDataRecord SizeDataRecord => new PartDataRecord(PartsCatalogue.Fields(this));

        string AeccPartSizeFilter.Name { get => Name; set => Name = value; }
        public PartDataRecord PartDataRecord => SizeDataRecord;
        AeccPartDataRecord AeccPartSizeFilter.PartDataRecord => SizeDataRecord;
        object AeccPartSizeFilter.ObjectID { get => ObjectId.OldId; set => throw new NotSupportedException(); }
        object AeccPartSizeFilter.Handle { get => Handle.ToString(); set => throw new NotSupportedException(); }
        object AeccPartSizeFilter.ObjectName { get => "AeccDbPartSizeFilter"; set => throw new NotSupportedException(); }
        object AeccPartSizeFilter.OwnerID { get => OwnerId.OldId; set => throw new NotSupportedException(); }
        object AeccPartSizeFilter.Application { get => StandIn.Com.Application; set => throw new NotSupportedException(); }
        object AeccPartSizeFilter.Document { get => StandIn.Com.DocumentOf(AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument); set => throw new NotSupportedException(); }
    }

}
