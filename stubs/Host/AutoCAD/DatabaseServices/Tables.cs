// Host stand-in: symbol tables and their records, dictionaries and xrecords.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>A table of named records; the records are the objects the table owns.</summary>
    public abstract partial class SymbolTable : DBObject, IEnumerable<ObjectId>
    {
        private IEnumerable<SymbolTableRecord> Records => Database.OwnedBy(ObjectId).OfType<SymbolTableRecord>();
        public bool Has(string name) => Records.Any(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Has(ObjectId id) => Records.Any(r => r.ObjectId == id);
        public ObjectId this[string name] => Records.Where(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)).Select(r => r.ObjectId).DefaultIfEmpty(ObjectId.Null).First() is var id && !id.IsNull ? id : throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound, "no record named " + name);
        public ObjectId Add(SymbolTableRecord record)
        {
            if (string.IsNullOrEmpty(record.Name)) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "a record needs a name");
            if (Has(record.Name)) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.DuplicateKey, record.Name + " is already in the table");
            return Database.AddObject(record, ObjectId);
        }
        public IEnumerator<ObjectId> GetEnumerator() => Records.Select(r => r.ObjectId).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract partial class SymbolTableRecord : DBObject
    {
        public string Name { get; set; } = "";
        /// <summary>A record of an attached external drawing carries the drawing's name before a bar.</summary>
        public bool IsDependent => Name.Contains("|");
        /// <summary>
        /// This is fixed at true in the stub, while the host reports whether a dependent record's
        /// external drawing resolved.
        /// </summary>
        public bool IsResolved => true;
    }

    public partial class BlockTable : SymbolTable { }
    public partial class LayerTable : SymbolTable { }
    public partial class LinetypeTable : SymbolTable { }
    public partial class TextStyleTable : SymbolTable { }
    public partial class DimStyleTable : SymbolTable { }
    public partial class RegAppTable : SymbolTable { }
    public partial class UcsTable : SymbolTable { }
    public partial class ViewTable : SymbolTable { }
    public partial class ViewportTable : SymbolTable { }

    /// <summary>A block definition; its entities are the objects it owns.</summary>
    public partial class BlockTableRecord : SymbolTableRecord, IEnumerable<ObjectId>
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";
        public Geometry.Point3d Origin { get; set; }
        public string Comments { get; set; } = "";
        /// <summary>The file of an external reference; empty for a plain block.</summary>
        public string PathName { get; set; } = "";
        public bool IsFromExternalReference => PathName.Length > 0;
        public bool IsLayout => Name.StartsWith("*", StringComparison.Ordinal) && (Name.StartsWith(ModelSpace, StringComparison.OrdinalIgnoreCase) || Name.StartsWith(PaperSpace, StringComparison.OrdinalIgnoreCase));
        public bool IsAnonymous => Name.StartsWith("*", StringComparison.Ordinal) && !IsLayout;
        public bool HasAttributeDefinitions => Database.OwnedBy(ObjectId).OfType<AttributeDefinition>().Any();
        public ObjectId AppendEntity(Entity entity) => Database.AddObject(entity, ObjectId);
        public IEnumerator<ObjectId> GetEnumerator() => Database.OwnedBy(ObjectId).OfType<Entity>().Select(e => e.ObjectId).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        /// <summary>The block references that insert this block.</summary>
        public ObjectIdCollection GetBlockReferenceIds(bool directOnly, bool includeErased) =>
            new ObjectIdCollection(Database.AllObjects.OfType<BlockReference>().Where(r => (includeErased || !r.IsErased) && r.BlockTableRecord == ObjectId).Select(r => r.ObjectId).ToArray());
    }

    public partial class LayerTableRecord : SymbolTableRecord
    {
        public Colors.Color Color { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7);
        public bool IsFrozen { get; set; }
        public bool IsLocked { get; set; }
        public bool IsOff { get; set; }
        public bool IsPlottable { get; set; } = true;
        public ObjectId LinetypeObjectId { get; set; }
        public string Description { get; set; } = "";
        protected internal override void OnAdded()
        {
            if (LinetypeObjectId.IsNull) LinetypeObjectId = Database.Live<LinetypeTableRecord>().Where(l => l.Name == "Continuous").Select(l => l.ObjectId).FirstOrDefault();
        }
    }

    public partial class LinetypeTableRecord : SymbolTableRecord
    {
        public string AsciiDescription { get; set; } = "";
    }

    public partial class TextStyleTableRecord : SymbolTableRecord
    {
        public string FileName { get; set; } = "txt";
        public double TextSize { get; set; }
    }

    public partial class DimStyleTableRecord : SymbolTableRecord { }
    public partial class RegAppTableRecord : SymbolTableRecord { }
    public partial class UcsTableRecord : SymbolTableRecord { }

    public partial class ViewTableRecord : SymbolTableRecord
    {
        public Geometry.Point2d CenterPoint { get; set; }
        public double Height { get; set; } = 10;
        public double Width { get; set; } = 10;
        public Geometry.Vector3d ViewDirection { get; set; } = Geometry.Vector3d.ZAxis;
    }

    public partial class ViewportTableRecord : SymbolTableRecord
    {
        public Geometry.Point2d CenterPoint { get; set; }
        public double Height { get; set; } = 10;
        public double Width { get; set; } = 10;
    }

    public partial struct DBDictionaryEntry
    {
        public DBDictionaryEntry(string key, ObjectId value) { Key = key; Value = value; }
        public string Key { get; }
        public ObjectId Value { get; }
        public static implicit operator DictionaryEntry(DBDictionaryEntry e) => new DictionaryEntry(e.Key, e.Value);
    }

    /// <summary>A dictionary of named objects; the entries are persisted by key.</summary>
    public partial class DBDictionary : DBObject, IEnumerable<DBDictionaryEntry>
    {
        [Persisted] internal SortedDictionary<string, ObjectId> Entries { get; set; } = new SortedDictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
        public int Count => Live().Count();
        private IEnumerable<KeyValuePair<string, ObjectId>> Live() => Entries.Where(e => !e.Value.IsErased);
        public bool Contains(string key) => Live().Any(e => string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase));
        public bool Contains(ObjectId id) => Live().Any(e => e.Value == id);
        public ObjectId GetAt(string key)
        {
            foreach (var e in Live()) if (string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase)) return e.Value;
            throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound, "no entry " + key);
        }
        /// <summary>Adds an object under a key (replacing what the key held) and returns its id.</summary>
        public ObjectId SetAt(string key, DBObject value)
        {
            if (Entries.TryGetValue(key, out var old) && old != value.ObjectId && !old.IsErased) old.Target.Erase();
            var id = value.ObjectId.IsNull ? Database.AddObject(value, ObjectId) : value.ObjectId;
            Entries[key] = id;
            return id;
        }
        /// <summary>Removes an entry, also one whose object is already erased.</summary>
        public ObjectId Remove(string key)
        {
            if (!Entries.TryGetValue(key, out var id)) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound, "no entry " + key);
            Entries.Remove(key);
            return id;
        }
        public void Remove(ObjectId id)
        {
            foreach (var k in Entries.Where(e => e.Value == id).Select(e => e.Key).ToList()) Entries.Remove(k);
        }
        public string NameAt(ObjectId id) => Entries.Where(e => e.Value == id).Select(e => e.Key).FirstOrDefault();
        public IEnumerator<DBDictionaryEntry> GetEnumerator() => Live().Select(e => new DBDictionaryEntry(e.Key, e.Value)).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public partial class Xrecord : DBObject
    {
        [Persisted] internal List<TypedValue> DataList { get; set; } = new List<TypedValue>();
        public ResultBuffer Data
        {
            get => DataList.Count == 0 ? null : new ResultBuffer(DataList.ToArray());
            set => DataList = value == null ? new List<TypedValue>() : value.AsArray().ToList();
        }
        public bool XlateReferences { get; set; } = true;
    }
}
