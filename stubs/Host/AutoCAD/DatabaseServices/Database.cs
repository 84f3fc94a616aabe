// Host stand-in: the drawing database (objects by handle, symbol tables, the named object dictionary),
// transactions and the host application services. Drawings are saved and read as the plain text
// format of DrawingFile.cs.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Database : DisposableWrapper
    {
        private readonly SortedDictionary<long, DBObject> objects = new SortedDictionary<long, DBObject>();
        private long nextHandle = 1;

        public Database() : this(true, true) { }
        /// <summary>
        /// noDocument is ignored in this stub.
        /// </summary>
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            if (buildDefaultDrawing) BuildDefaultDrawing();
        }

        public TransactionManager TransactionManager { get; }
        public string Filename { get; internal set; } = "";
        public string OriginalFileName { get; internal set; } = "";
        public ObjectId BlockTableId => TableId<BlockTable>();
        public ObjectId LayerTableId => TableId<LayerTable>();
        public ObjectId LinetypeTableId => TableId<LinetypeTable>();
        public ObjectId TextStyleTableId => TableId<TextStyleTable>();
        public ObjectId DimStyleTableId => TableId<DimStyleTable>();
        public ObjectId RegAppTableId => TableId<RegAppTable>();
        public ObjectId UcsTableId => TableId<UcsTable>();
        public ObjectId ViewTableId => TableId<ViewTable>();
        public ObjectId ViewportTableId => TableId<ViewportTable>();
        public ObjectId NamedObjectsDictionaryId => objects.Values.OfType<DBDictionary>().Where(d => d.OwnerId.IsNull).Select(d => d.ObjectId).FirstOrDefault();
        public ObjectId ModelSpaceId => BlockId(BlockTableRecord.ModelSpace);
        public ObjectId PaperSpaceId => BlockId(BlockTableRecord.PaperSpace);
        /// <summary>Model space while TileMode is on, paper space otherwise.</summary>
        public ObjectId CurrentSpaceId => TileMode ? ModelSpaceId : PaperSpaceId;
        /// <summary>Paper space's own viewport (the viewport entity numbered 1 in paper space), else the active viewport record.</summary>
        public ObjectId PaperSpaceVportId => LayoutViewport(1) is var v && !v.IsNull ? v : objects.Values.OfType<ViewportTableRecord>().Select(r => r.ObjectId).FirstOrDefault();
        /// <summary>Stand-in only: the paper-space viewport entity with a number, or Null.</summary>
        internal ObjectId LayoutViewport(int number) => objects.Values.OfType<Viewport>().Where(v => !v.IsErased && v.OwnerId == PaperSpaceId && v.Number == number).Select(v => v.ObjectId).FirstOrDefault();
        public bool TileMode { get; set; } = true;
        /// <summary>The current layer.</summary>
        public ObjectId Clayer { get; set; }

        public event ObjectEventHandler ObjectAppended;
        public event ObjectEventHandler ObjectModified;
        public event ObjectErasedEventHandler ObjectErased;
        public event DatabaseIOEventHandler BeginSave;
        public event EventHandler SaveComplete;

        private ObjectId TableId<T>() where T : SymbolTable => objects.Values.OfType<T>().Select(t => t.ObjectId).FirstOrDefault();
        private ObjectId BlockId(string name) => objects.Values.OfType<BlockTableRecord>().Where(b => !b.IsErased && string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)).Select(b => b.ObjectId).FirstOrDefault();

        private void BuildDefaultDrawing()
        {
            var bt = AddObject(new BlockTable(), ObjectId.Null);
            AddObject(new BlockTableRecord { Name = BlockTableRecord.ModelSpace }, bt);
            AddObject(new BlockTableRecord { Name = BlockTableRecord.PaperSpace }, bt);
            var lt = AddObject(new LayerTable(), ObjectId.Null);
            Clayer = AddObject(new LayerTableRecord { Name = "0" }, lt);
            var ltt = AddObject(new LinetypeTable(), ObjectId.Null);
            foreach (var n in new[] { "ByBlock", "ByLayer", "Continuous" }) AddObject(new LinetypeTableRecord { Name = n }, ltt);
            ((LayerTableRecord)Clayer.Target).LinetypeObjectId = Live<LinetypeTableRecord>().Single(l => l.Name == "Continuous").ObjectId;
            AddObject(new TextStyleTableRecord { Name = "Standard" }, AddObject(new TextStyleTable(), ObjectId.Null));
            AddObject(new DimStyleTableRecord { Name = "Standard" }, AddObject(new DimStyleTable(), ObjectId.Null));
            AddObject(new RegAppTableRecord { Name = "ACAD" }, AddObject(new RegAppTable(), ObjectId.Null));
            AddObject(new UcsTable(), ObjectId.Null);
            AddObject(new ViewTable(), ObjectId.Null);
            AddObject(new ViewportTableRecord { Name = "*Active" }, AddObject(new ViewportTable(), ObjectId.Null));
            var nod = AddObject(new DBDictionary(), ObjectId.Null);
            ((DBDictionary)nod.Target).SetAt("ACAD_GROUP", new DBDictionary());
            // what a civil drawing always holds: the point group of every point and the Standard point styles
            AddObject(new Autodesk.Civil.DatabaseServices.Styles.PointStyle { Name = "Standard" }, ObjectId.Null);
            AddObject(new Autodesk.Civil.DatabaseServices.Styles.PointLabelStyle { Name = "Standard" }, ObjectId.Null);
            AddObject(new Autodesk.Civil.DatabaseServices.PointGroup { Name = Autodesk.Civil.DatabaseServices.PointGroup.AllPoints, IncludeRawDescriptions = "*" }, ObjectId.Null);
        }

        internal DBObject Find(long handle) => objects.TryGetValue(handle, out var o) ? o : null;
        /// <summary>Every object of the drawing, erased ones included, in handle order.</summary>
        public IEnumerable<DBObject> AllObjects => objects.Values.ToList();
        internal IEnumerable<T> Live<T>() where T : DBObject => objects.Values.OfType<T>().Where(o => !o.IsErased).ToList();
        internal IEnumerable<DBObject> OwnedBy(ObjectId owner) => objects.Values.Where(o => !o.IsErased && o.OwnerId == owner).ToList();
        internal bool HasRegApp(string name) => Live<RegAppTableRecord>().Any(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));

        /// <summary>Adds an object to the database under an owner; a handle of 0 takes the next free one.</summary>
        internal ObjectId AddObject(DBObject o, ObjectId owner, long handle = 0)
        {
            if (!o.ObjectId.IsNull) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "the object is already in a database");
            if (handle == 0) handle = nextHandle;
            if (objects.ContainsKey(handle)) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.DuplicateKey, "handle " + handle.ToString("X") + " is taken");
            nextHandle = Math.Max(nextHandle, handle + 1);
            objects[handle] = o;
            o.ObjectId = new ObjectId(this, handle);
            o.OwnerId = owner;
            o.OnAdded();
            TransactionManager.NoteNew(o);
            ObjectAppended?.Invoke(this, new ObjectEventArgs(o));
            return o.ObjectId;
        }

        internal void RemoveObject(DBObject o)
        {
            objects.Remove(o.ObjectId.handle);
            o.ObjectId = ObjectId.Null;
        }

        /// <summary>Swaps the handles of two objects; each keeps the objects it owns.</summary>
        internal void SwapIds(DBObject a, DBObject b)
        {
            long ha = a.ObjectId.handle, hb = b.ObjectId.handle;
            var ownedByA = objects.Values.Where(o => o.OwnerId.handle == ha && o.OwnerId.db == this).ToList();
            var ownedByB = objects.Values.Where(o => o.OwnerId.handle == hb && o.OwnerId.db == this).ToList();
            objects[ha] = b; objects[hb] = a;
            a.ObjectId = new ObjectId(this, hb); b.ObjectId = new ObjectId(this, ha);
            foreach (var o in ownedByA) o.OwnerId = a.ObjectId;
            foreach (var o in ownedByB) o.OwnerId = b.ObjectId;
        }

        internal void NoteErased(DBObject o, bool erased)
        {
            TransactionManager.NoteOpenForWrite(o);
            ObjectErased?.Invoke(this, new ObjectErasedEventArgs(o, erased));
        }

        /// <summary>Reports a modified object, then the objects that draw it (they change with it).</summary>
        internal void RaiseModified(DBObject o)
        {
            ObjectModified?.Invoke(this, new ObjectEventArgs(o));
            foreach (var d in o.DrawnBy().Distinct().ToList()) ObjectModified?.Invoke(this, new ObjectEventArgs(d));
        }

        /// <summary>The id of the object with a handle; Null (or a failure) when there is none.</summary>
        public ObjectId GetObjectId(bool createIfNotFound, Handle handle, int reserved)
        {
            // createIfNotFound and reserved are ignored here, so an unknown handle always throws;
            // in AutoCAD, createIfNotFound set to true makes an id for the handle instead.
            if (objects.ContainsKey(handle.Value)) return new ObjectId(this, handle.Value);
            throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidKey, "no object has handle " + handle);
        }
        /// <summary>Stand-in only: the id of an object by handle, or Null.</summary>
        public ObjectId TryGetObjectId(long handle) => objects.ContainsKey(handle) ? new ObjectId(this, handle) : ObjectId.Null;

        /// <summary>
        /// This stub writes the plain text format of DrawingFile and ignores version, whereas
        /// AutoCAD writes a DWG file of the given version.
        /// </summary>
        public void SaveAs(string fileName, DwgVersion version)
        {
            BeginSave?.Invoke(this, new DatabaseIOEventArgs(fileName));
            DrawingFile.Write(this, fileName);
            Filename = Path.GetFullPath(fileName);
            SaveComplete?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Reads a drawing file of the stand-in's text format into this (empty) database.</summary>
        public void ReadDwgFile(string fileName, FileShare sharing, bool allowCPConversion, string password)
        {
            // Sharing, code page conversion and password are ignored, and the file must be in this
            // stub's text format rather than DWG.
            var path = DrawingFile.Normalize(fileName);
            if (!File.Exists(path)) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound, "cannot find " + fileName);
            foreach (var h in objects.Keys.ToList()) RemoveObject(objects[h]);
            nextHandle = 1;
            DrawingFile.Read(this, path);
            Filename = Path.GetFullPath(path);
            OriginalFileName = Filename;
        }
        public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password) => ReadDwgFile(fileName, FileShare.Read, allowCPConversion, password);
        /// <summary>
        /// Empty in this stub, whereas AutoCAD reads in all remaining objects and, with closeFile
        /// true, releases the file.
        /// </summary>
        public void CloseInput(bool closeFile) { }

        public override void Dispose() { IsDisposed = true; }
        /// <summary>
        /// Insert and LoadLineTypeFile only throw NotImplementedException here, whereas AutoCAD
        /// inserts a drawing as a block and loads linetype definitions from a linetype file.
        /// </summary>
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Insert(string myfilename, Autodesk.AutoCAD.DatabaseServices.Database acPasteDb, bool arg2) { throw new NotImplementedException(); }
        public void LoadLineTypeFile(string linetypeName, string filenameLinetype) { throw new NotImplementedException(); }
        /// <summary>
        /// An int in this stub, whereas AutoCAD's Userr3 is a double, like the USERR3 system
        /// variable.
        /// </summary>
        public int Userr3 { get; set; }
    }

    public enum DwgVersion { Current = 0, Newest = 0, AC1024 = 29, AC1027 = 31, AC1032 = 33 }
    public enum FileOpenMode { OpenForReadAndReadShare = 1, OpenForReadAndWriteNoShare = 2, OpenForReadAndAllShare = 3, OpenTryForReadShare = 4 }

    public partial class TransactionManager : RXObject
    {
        private readonly Database db;
        private readonly List<Transaction> stack = new List<Transaction>();
        internal TransactionManager(Database database) { db = database; }
        public Transaction TopTransaction => stack.Count == 0 ? null : stack[stack.Count - 1];
        public int NumberOfActiveTransactions => stack.Count;
        public Transaction StartTransaction() { var t = new Transaction(db, this); stack.Add(t); return t; }
        /// <summary>
        /// Gives an ordinary Transaction here, whereas AutoCAD returns an OpenCloseTransaction.
        /// </summary>
        public Transaction StartOpenCloseTransaction() => StartTransaction();
        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased)
        {
            var t = TopTransaction ?? throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable, "no transaction is active");
            return t.GetObject(id, mode, openErased);
        }
        public void AddNewlyCreatedDBObject(DBObject o, bool add) => TopTransaction?.AddNewlyCreatedDBObject(o, add);
        /// <summary>
        /// Both graphics calls are empty in this stub, whereas AutoCAD updates the displayed
        /// graphics.
        /// </summary>
        public void QueueForGraphicsFlush() { }
        public void FlushGraphics() { }
        internal void Pop(Transaction t) => stack.Remove(t);
        internal void NoteOpenForWrite(DBObject o) { if (TopTransaction != null) TopTransaction.Track(o); else if (!o.IsNewObject) db.RaiseModified(o); }
        internal void NoteNew(DBObject o) => TopTransaction?.TrackNew(o);
    }

    /// <summary>
    /// Opens objects; remembers the state of each object opened for write, so that Abort restores it and
    /// removes the objects added meanwhile; Commit reports each modified object to the database's events.
    /// </summary>
    public partial class Transaction : DisposableWrapper
    {
        private readonly Database db;
        private readonly TransactionManager tm;
        private readonly Dictionary<DBObject, string> before = new Dictionary<DBObject, string>();
        private readonly List<DBObject> added = new List<DBObject>();
        private bool ended;
        internal Transaction(Database database, TransactionManager manager) { db = database; tm = manager; }
        public TransactionManager TransactionManager => tm;

        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => GetObject(id, mode, openErased, false);
        /// <summary>
        /// forceOpenOnLockedLayer is ignored, so entities on locked layers open for write; AutoCAD
        /// refuses that unless the flag is set.
        /// </summary>
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            if (id.IsNull) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId);
            var o = id.Target ?? throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId);
            if (o.IsErased && !openErased) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased);
            if (mode == OpenMode.ForWrite) { Track(o); o.IsWriteEnabled = true; }
            return o;
        }

        internal void Track(DBObject o)
        {
            if (added.Contains(o) || before.ContainsKey(o)) return;
            before[o] = DrawingFile.Snapshot(o);
        }
        internal void TrackNew(DBObject o) { if (!added.Contains(o)) added.Add(o); }

        public void AddNewlyCreatedDBObject(DBObject o, bool add)
        {
            if (add) TrackNew(o);
            else if (added.Remove(o)) db.RemoveObject(o);
        }

        public void Commit()
        {
            if (ended) return;
            ended = true;
            tm.Pop(this);
            var outer = tm.TopTransaction;
            if (outer != null)
            {
                foreach (var kv in before) if (!outer.HasSeen(kv.Key)) outer.before[kv.Key] = kv.Value;
                foreach (var o in added) outer.TrackNew(o);
            }
            else
            {
                foreach (var o in before.Keys.Where(o => !o.IsErased && !o.IsNewObject)) db.RaiseModified(o);
            }
            foreach (var o in before.Keys.Concat(added)) { o.IsWriteEnabled = false; o.RaiseClosed(); }
        }
        private bool HasSeen(DBObject o) => before.ContainsKey(o) || added.Contains(o);

        public void Abort()
        {
            if (ended) return;
            ended = true;
            tm.Pop(this);
            foreach (var kv in before) { DrawingFile.Restore(kv.Key, kv.Value); kv.Key.IsWriteEnabled = false; }
            foreach (var o in added) if (!o.IsNewObject) db.RemoveObject(o);
        }

        public override void Dispose()
        {
            if (!ended) Abort();
            IsDisposed = true;
        }
    }

    public enum FindFileHint { Default = 0 }

    public partial class HostApplicationServices : RXObject
    {
        public static HostApplicationServices Current { get; } = new HostApplicationServices();
        private static Database working;
        /// <summary>The database commands work on: the active document's, unless set.</summary>
        public static Database WorkingDatabase
        {
            get => working ?? Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument?.Database;
            set => working = value;
        }
        /// <summary>
        /// Full path of a file: as given, or found in the working folder, the drawing's folder or the
        /// folders of the STANDIN_SUPPORT_PATH setting (separated by the path separator).
        /// </summary>
        public string FindFile(string fileName, Database database, FindFileHint hint)
        {
            var name = DrawingFile.Normalize(fileName);
            var dirs = new List<string> { Environment.CurrentDirectory };
            if (!string.IsNullOrEmpty(database?.Filename)) dirs.Add(Path.GetDirectoryName(database.Filename));
            dirs.AddRange((Environment.GetEnvironmentVariable("STANDIN_SUPPORT_PATH") ?? "").Split(new[] { Path.PathSeparator }, StringSplitOptions.RemoveEmptyEntries));
            if (Path.IsPathRooted(name) && File.Exists(name)) return name;
            foreach (var d in dirs)
            {
                var p = Path.Combine(d, Path.GetFileName(name));
                if (File.Exists(p)) return Path.GetFullPath(p);
            }
            throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound, "cannot find " + fileName);
        }
    }
}
