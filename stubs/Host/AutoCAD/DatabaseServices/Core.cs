// Host stand-in: the drawing database's object model core (ids, handles, objects, typed values, collections).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode { ForRead = 0, ForWrite = 1, ForNotify = 2 }

    public enum DxfCode
    {
        Operator = -4,
        Start = 0,
        Text = 1,
        BlockName = 2,
        DimStyleName = 3,
        Handle = 5,
        LinetypeName = 6,
        TextStyleName = 7,
        LayerName = 8,
        Elevation = 38,
        Real = 40,
        Color = 62,
        Int32 = 90,
        SoftPointerId = 330,
        ExtendedDataAsciiString = 1000,
        ExtendedDataRegAppName = 1001,
    }

    public partial struct Handle : IComparable<Handle>
    {
        public Handle(long value) { Value = value; }
        public long Value { get; }
        public int CompareTo(Handle other) => Value.CompareTo(other.Value);
        public static bool operator ==(Handle a, Handle b) => a.Value == b.Value;
        public static bool operator !=(Handle a, Handle b) => a.Value != b.Value;
        public override bool Equals(object o) => o is Handle h && h.Value == Value;
        public override int GetHashCode() => Value.GetHashCode();
        public override string ToString() => Value.ToString("X");
    }

    /// <summary>Identifies an object of a database: the database and the object's handle.</summary>
    public partial struct ObjectId : IComparable<ObjectId>
    {
        internal readonly Database db;
        internal readonly long handle;
        internal ObjectId(Database database, long h) { db = database; handle = h; }
        public static ObjectId Null => default;
        public bool IsNull => db == null || handle == 0;
        public bool IsValid => !IsNull && db.Find(handle) != null;
        public bool IsErased => IsNull || (db.Find(handle)?.IsErased ?? true);
        /// <summary>
        /// IsEffectivelyErased is just IsErased in this stub; in AutoCAD it is also true when an
        /// owner of the object is erased.
        /// </summary>
        public bool IsEffectivelyErased => IsErased;
        public Handle Handle => new Handle(handle);
        public Database Database => db;
        public RXClass ObjectClass => IsNull ? null : RXClass.GetClass(db.Find(handle)?.GetType() ?? typeof(DBObject));
        /// <summary>The old-style id: here the handle, which is unique in a database.</summary>
        public IntPtr OldIdPtr => new IntPtr(handle);
        public long OldId => handle;
        internal DBObject Target => IsNull ? null : db.Find(handle);
        public DBObject GetObject(OpenMode mode) => GetObject(mode, false);
        /// <summary>
        /// Without an active transaction this stub returns the live object directly, whereas
        /// AutoCAD's ObjectId.GetObject opens through the top transaction and throws when none is
        /// active.
        /// </summary>
        public DBObject GetObject(OpenMode mode, bool openErased)
        {
            var tr = db?.TransactionManager.TopTransaction;
            if (tr != null) return tr.GetObject(this, mode, openErased);
            var o = Target ?? throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId);
            if (o.IsErased && !openErased) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased);
            return o;
        }
        public int CompareTo(ObjectId other) => handle.CompareTo(other.handle);
        public static bool operator ==(ObjectId a, ObjectId b) => (a.IsNull && b.IsNull) || (a.db == b.db && a.handle == b.handle);
        public static bool operator !=(ObjectId a, ObjectId b) => !(a == b);
        public override bool Equals(object o) => o is ObjectId id && id == this;
        public override int GetHashCode() => handle.GetHashCode();
        public override string ToString() => "(" + handle.ToString() + ")";
        /// <summary>The id of an old-style id (see OldIdPtr) in the working database.</summary>
        public ObjectId(IntPtr oldId) { db = HostApplicationServices.WorkingDatabase; handle = oldId.ToInt64(); }
    }

    public delegate void ObjectClosedEventHandler(object sender, ObjectClosedEventArgs e);

    /// <summary>
    /// Every object of a drawing. Objects live in their database; a transaction hands out the live object,
    /// records what it opens for write and reports the modification when it commits.
    /// </summary>
    public abstract partial class DBObject : Autodesk.AutoCAD.GraphicsInterface.Drawable
    {
        private ObjectId id;
        public ObjectId ObjectId { get => id; internal set => id = value; }
        public ObjectId Id => id;
        /// <summary>Persisted: the owner (a block table record for entities, a dictionary or table otherwise).</summary>
        public ObjectId OwnerId { get; set; }
        public Handle Handle => id.Handle;
        public Database Database => id.Database;
        public bool IsErased { get; internal set; }
        public bool IsNewObject => id.IsNull;
        public bool IsWriteEnabled { get; internal set; }
        /// <summary>
        /// Always true in this stub, whereas AutoCAD reports whether the object is currently open
        /// for read.
        /// </summary>
        public bool IsReadEnabled => true;
        /// <summary>Persisted: the extension dictionary's id, Null when there is none.</summary>
        public ObjectId ExtensionDictionary { get; set; }

        /// <summary>Persisted: extended data by registered application name, each list starting with its 1001 group.</summary>
        [Persisted] internal Dictionary<string, List<TypedValue>> XDataByApp { get; set; } = new Dictionary<string, List<TypedValue>>(StringComparer.OrdinalIgnoreCase);

        public event ObjectClosedEventHandler ObjectClosed;
        internal void RaiseClosed() => ObjectClosed?.Invoke(this, new ObjectClosedEventArgs(id));

        public void UpgradeOpen()
        {
            if (IsWriteEnabled) return;
            IsWriteEnabled = true;
            Database?.TransactionManager.NoteOpenForWrite(this);
        }
        public void DowngradeOpen() { IsWriteEnabled = false; }
        public void Erase() => Erase(true);
        /// <summary>
        /// This stub does not check the open mode, whereas AutoCAD throws eNotOpenForWrite when
        /// erasing an object that is not open for write.
        /// </summary>
        public void Erase(bool erasing)
        {
            if (IsErased == erasing) return;
            IsErased = erasing;
            Database?.NoteErased(this, erasing);
            // an entity's sub-entities (a block reference's attributes, a polyline's vertices) go with it
            if (this is Entity && Database != null) foreach (var sub in Database.AllObjects.OfType<Entity>().Where(o => o.OwnerId == ObjectId)) sub.Erase(erasing);
        }

        /// <summary>All extended data; setting it replaces the data of each application the buffer names.</summary>
        public ResultBuffer XData
        {
            get
            {
                if (XDataByApp.Count == 0) return null;
                return new ResultBuffer(XDataByApp.Values.SelectMany(v => v).ToArray());
            }
            set
            {
                if (value == null) return;
                string app = null;
                foreach (var tv in value)
                {
                    if (tv.TypeCode == (short)DxfCode.ExtendedDataRegAppName)
                    {
                        app = Convert.ToString(tv.Value);
                        if (Database != null && !Database.HasRegApp(app)) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase, "application " + app + " is not registered");
                        XDataByApp[app] = new List<TypedValue>();
                    }
                    if (app == null) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.BadDxfSequence);
                    XDataByApp[app].Add(tv);
                }
                foreach (var k in XDataByApp.Where(k => k.Value.Count <= 1).Select(k => k.Key).ToList()) XDataByApp.Remove(k);
            }
        }
        public ResultBuffer GetXDataForApplication(string app) => XDataByApp.TryGetValue(app, out var l) ? new ResultBuffer(l.ToArray()) : null;

        public void CreateExtensionDictionary()
        {
            if (!ExtensionDictionary.IsNull) return;
            var d = new DBDictionary();
            ExtensionDictionary = Database.AddObject(d, id);
        }

        /// <summary>The COM automation face of this object: the same object.</summary>
        public object AcadObject => this;
        /// <summary>Stand-in only: the objects that draw this one elsewhere and change with it.</summary>
        internal virtual IEnumerable<DBObject> DrawnBy() => Enumerable.Empty<DBObject>();
        /// <summary>The COM ObjectName (the run-time class name), for late-bound reads of the COM face.</summary>
        public string ObjectName => Autodesk.AutoCAD.Runtime.RXClass.GetClass(GetType()).Name;
        /// <summary>The id of the object behind a COM automation object.</summary>
        public static ObjectId FromAcadObject(object comObject) => comObject is DBObject o ? o.ObjectId : ObjectId.Null;

        /// <summary>Swaps the ids (and handles) of this object and another of the same database.</summary>
        public void SwapIdWith(ObjectId otherId, bool swapXdata, bool swapExtDicts)
        {
            var other = otherId.Target;
            Database.SwapIds(this, other);
            if (!swapXdata) (XDataByApp, other.XDataByApp) = (other.XDataByApp, XDataByApp);
            if (!swapExtDicts) (ExtensionDictionary, other.ExtensionDictionary) = (other.ExtensionDictionary, ExtensionDictionary);
        }

        /// <summary>Writes the object's references to a filer: every ObjectId it holds.</summary>
        public void DwgOut(DwgFiler filer)
        {
            // Only persisted ObjectId properties and ObjectId lists reach the filer, all as hard
            // pointers; AutoCAD's DwgOut writes all of the object's data.
            foreach (var p in DrawingFile.PersistedProperties(GetType()))
            {
                var v = p.GetValue(this);
                if (v is ObjectId oid) filer.WriteHardPointerId(oid);
                else if (v is IEnumerable<ObjectId> ids) foreach (var i in ids) filer.WriteHardPointerId(i);
            }
        }

        /// <summary>
        /// This stub only marks the object disposed, whereas in AutoCAD disposing an open object
        /// closes it, and disposing one that was never added to a database deletes it.
        /// </summary>
        public override void Dispose() { IsDisposed = true; }
        /// <summary>Called by the database when the object is first added; sets defaults that need the database.</summary>
        protected internal virtual void OnAdded() { }
    }

    public abstract partial class DwgFiler : RXObject
    {
        public abstract void WriteHardPointerId(ObjectId value);
    }

    public partial class ObjectEventArgs : EventArgs
    {
        public ObjectEventArgs(DBObject o) { DBObject = o; }
        public DBObject DBObject { get; }
    }

    public partial class ObjectErasedEventArgs : ObjectEventArgs
    {
        public ObjectErasedEventArgs(DBObject o, bool erased) : base(o) { Erased = erased; }
        public bool Erased { get; }
    }

    public partial class ObjectClosedEventArgs : EventArgs
    {
        public ObjectClosedEventArgs(ObjectId id) { Id = id; }
        public ObjectId Id { get; }
    }

    public partial class DatabaseIOEventArgs : EventArgs
    {
        public DatabaseIOEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
    }

    public delegate void ObjectEventHandler(object sender, ObjectEventArgs e);
    public delegate void ObjectErasedEventHandler(object sender, ObjectErasedEventArgs e);
    public delegate void DatabaseIOEventHandler(object sender, DatabaseIOEventArgs e);

    /// <summary>A LISP or DXF value with its type code.</summary>
    public partial struct TypedValue
    {
        public TypedValue(int typeCode) : this(typeCode, null) { }
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
        public short TypeCode { get; }
        public object Value { get; }
        public override string ToString() => "(" + TypeCode + "," + Value + ")";
    }

    public partial class ResultBuffer : DisposableWrapper, IEnumerable<TypedValue>
    {
        private readonly List<TypedValue> items = new List<TypedValue>();
        public ResultBuffer() { }
        public ResultBuffer(params TypedValue[] values) { items.AddRange(values); }
        public void Add(TypedValue value) => items.Add(value);
        /// <summary>Adds a value, or the values of another buffer.</summary>
        public void Add(object value)
        {
            if (value is ResultBuffer rb) items.AddRange(rb.items);
            else items.Add(value is TypedValue tv ? tv : throw new ArgumentException("a ResultBuffer holds TypedValues"));
        }
        /// <summary>Frees the values: the buffer is empty afterwards.</summary>
        public override void Dispose() { items.Clear(); IsDisposed = true; }
        public TypedValue[] AsArray() => items.ToArray();
        public IEnumerator<TypedValue> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
        public override string ToString() => string.Join(" ", items);
    }

    public partial class ObjectIdCollection : IEnumerable<ObjectId>
    {
        private readonly List<ObjectId> items = new List<ObjectId>();
        public ObjectIdCollection() { }
        public ObjectIdCollection(ObjectId[] ids) { items.AddRange(ids); }
        public int Count => items.Count;
        public ObjectId this[int i] { get => items[i]; set => items[i] = value; }
        public int Add(ObjectId id) { items.Add(id); return items.Count - 1; }
        public void Remove(ObjectId id) => items.Remove(id);
        public void RemoveAt(int i) => items.RemoveAt(i);
        public void Insert(int i, ObjectId id) => items.Insert(i, id);
        public bool Contains(ObjectId id) => items.Contains(id);
        public int IndexOf(ObjectId id) => items.IndexOf(id);
        public void Clear() => items.Clear();
        public void CopyTo(ObjectId[] array, int index) => items.CopyTo(array, index);
        public IEnumerator<ObjectId> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public partial class DBObjectCollection : DisposableWrapper, IEnumerable<DBObject>
    {
        private readonly List<DBObject> items = new List<DBObject>();
        public int Count => items.Count;
        public DBObject this[int i] => items[i];
        public int Add(DBObject o) { items.Add(o); return items.Count - 1; }
        public void Remove(DBObject o) => items.Remove(o);
        public void Clear() => items.Clear();
        public IEnumerator<DBObject> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public partial struct Extents3d
    {
        public Extents3d(Geometry.Point3d min, Geometry.Point3d max) { MinPoint = min; MaxPoint = max; }
        public Geometry.Point3d MinPoint { get; }
        public Geometry.Point3d MaxPoint { get; }
        public static Extents3d Of(IEnumerable<Geometry.Point3d> pts)
        {
            var l = pts.ToList();
            if (l.Count == 0) return new Extents3d();
            return new Extents3d(new Geometry.Point3d(l.Min(p => p.X), l.Min(p => p.Y), l.Min(p => p.Z)), new Geometry.Point3d(l.Max(p => p.X), l.Max(p => p.Y), l.Max(p => p.Z)));
        }
    }
}
