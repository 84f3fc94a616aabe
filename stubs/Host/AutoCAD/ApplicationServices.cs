// Host stand-in: the application, its documents and the document events. The session (StandIn.Session)
// creates the application with its first document; dialogs are shown as real WinForms windows.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        private static DocumentCollection docs;
        private static readonly Dictionary<string, object> sysvars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            ["OSMODE"] = (short)0, ["LUPREC"] = (short)4, ["VIEWSIZE"] = 100.0, ["TEXTSTYLE"] = "Standard", ["CTAB"] = "Model", ["CVPORT"] = (short)1,
            // the sign-in service is not rebuilt: nobody is signed in
            ["ONLINEUSERID"] = "",
        };
        public static DocumentCollection DocumentManager => docs ?? (docs = new DocumentCollection());
        /// <summary>
        /// The version is fixed at 24.3 here, while AutoCAD reports the release that is actually
        /// running.
        /// </summary>
        public static Version Version => new Version(24, 3);
        public static Autodesk.AutoCAD.Windows.Window MainWindow { get; } = new Autodesk.AutoCAD.Windows.Window();

        /// <summary>A system variable; DWGPREFIX, DWGNAME, CLAYER and CMDNAMES follow the active document.</summary>
        public static object GetSystemVariable(string name)
        {
            var doc = DocumentManager.MdiActiveDocument;
            switch (name.ToUpperInvariant())
            {
                case "DWGNAME": return doc == null ? "" : Path.GetFileName(doc.Name);
                case "DWGPREFIX":
                    if (doc == null) return "";
                    var dir = Path.GetDirectoryName(Path.GetFullPath(doc.Name));
                    return dir.EndsWith(Path.DirectorySeparatorChar.ToString()) ? dir : dir + Path.DirectorySeparatorChar;
                case "CLAYER": return (doc?.Database.Clayer.GetObject(OpenMode.ForRead) as LayerTableRecord)?.Name ?? "0";
                case "CMDNAMES": return doc?.CommandInProgress ?? "";
            }
            if (sysvars.TryGetValue(name, out var v)) return v;
            throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "unknown system variable " + name);
        }

        public static void SetSystemVariable(string name, object value)
        {
            if (name.Equals("CLAYER", StringComparison.OrdinalIgnoreCase))
            {
                var db = DocumentManager.MdiActiveDocument.Database;
                using (var tr = db.TransactionManager.StartTransaction())
                {
                    var lt = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                    db.Clayer = lt[Convert.ToString(value)];
                    tr.Commit();
                }
                return;
            }
            // Any name is stored here, even an unknown or read-only one such as DWGNAME, where
            // AutoCAD throws; a stored DWGNAME is still shadowed by the computed value in
            // GetSystemVariable.
            sysvars[name] = value;
        }

        /// <summary>
        /// Does nothing in this stub, whereas AutoCAD redraws the screen.
        /// </summary>
        public static void UpdateScreen() { }
        public static void ShowAlertDialog(string message) => MessageBox.Show(message, "AutoCAD");
        /// <summary>The COM automation application.</summary>
        public static object AcadApplication => StandIn.Com.Application;
        public static DialogResult ShowModalDialog(Form form) => Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form);
        public static void ShowModelessDialog(Form form) => Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form);
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static DocumentCollection DocumentManager => Core.Application.DocumentManager;
        public static Version Version => Core.Application.Version;
        public static Autodesk.AutoCAD.Windows.Window MainWindow => Core.Application.MainWindow;
        public static object AcadApplication => Core.Application.AcadApplication;
        public static object GetSystemVariable(string name) => Core.Application.GetSystemVariable(name);
        public static void SetSystemVariable(string name, object value) => Core.Application.SetSystemVariable(name, value);
        public static void UpdateScreen() => Core.Application.UpdateScreen();
        public static void ShowAlertDialog(string message) => Core.Application.ShowAlertDialog(message);
        public static DialogResult ShowModalDialog(Form form) => ShowModalDialog(null, form, true);
        public static DialogResult ShowModalDialog(IWin32Window owner, Form form) => ShowModalDialog(owner, form, true);
        /// <summary>
        /// persistSizeAndPosition is ignored here, whereas AutoCAD uses it to keep the dialog's
        /// size and position between showings.
        /// </summary>
        public static DialogResult ShowModalDialog(IWin32Window owner, Form form, bool persistSizeAndPosition) => StandIn.Dialogs.Modal(form, () => owner == null ? form.ShowDialog() : form.ShowDialog(owner));
        /// <summary>
        /// The IntPtr owner is ignored, so the dialog is shown with no owner window.
        /// </summary>
        public static DialogResult ShowModalDialog(IntPtr owner, Form form, bool persistSizeAndPosition) => StandIn.Dialogs.Modal(form, form.ShowDialog);
        public static void ShowModelessDialog(Form form) => ShowModelessDialog(null, form, true);
        public static void ShowModelessDialog(IWin32Window owner, Form form) => ShowModelessDialog(owner, form, true);
        public static void ShowModelessDialog(IWin32Window owner, Form form, bool persistSizeAndPosition) { if (owner == null) form.Show(); else form.Show(owner); }
        public static void ShowModelessDialog(IntPtr owner, Form form, bool persistSizeAndPosition) => form.Show();
        public static Autodesk.AutoCAD.Runtime.UserConfigurationManager UserConfigurationManager { get; } = new Autodesk.AutoCAD.Runtime.UserConfigurationManager();
            public static void ShowModelessWindow(System.Uri uri) { throw new NotImplementedException(); }
    }

    public enum DocumentLockMode { NotLocked = 0, Read = 1, ProtectedAutoWrite = 2, AutoWrite = 4, Write = 8, ExclusiveWrite = 16 }

    public partial class DocumentLock : IDisposable
    {
        private readonly Document doc;
        private readonly DocumentLockMode previous;
        internal DocumentLock(Document d, DocumentLockMode mode) { doc = d; previous = d.LockMode; d.LockMode = mode; }
        public void Dispose() { doc.LockMode = previous; }
    }

    public partial class DocumentCollectionEventArgs : EventArgs
    {
        public DocumentCollectionEventArgs(Document d) { Document = d; }
        public Document Document { get; }
    }

    public partial class DocumentDestroyedEventArgs : EventArgs
    {
        public DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
    }

    public partial class DocumentLockModeChangedEventArgs : EventArgs
    {
        public DocumentLockModeChangedEventArgs(Document d, DocumentLockMode previous, DocumentLockMode current) { Document = d; MyPreviousMode = previous; MyCurrentMode = current; CurrentMode = current; }
        public Document Document { get; }
        public DocumentLockMode MyPreviousMode { get; }
        public DocumentLockMode MyCurrentMode { get; }
        public DocumentLockMode CurrentMode { get; }
        public string GlobalCommandName => Document.CommandInProgress;
    }

    public partial class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string name) { GlobalCommandName = name; }
        public string GlobalCommandName { get; }
    }

    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);
    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);
    public delegate void DocumentLockModeChangedEventHandler(object sender, DocumentLockModeChangedEventArgs e);
    public delegate void CommandEventHandler(object sender, CommandEventArgs e);

    public partial class DocumentCollection : IEnumerable
    {
        private readonly List<Document> docs = new List<Document>();
        private Document active;
        public Document MdiActiveDocument
        {
            get => active;
            set
            {
                if (value == active) return;
                if (active != null) DocumentToBeDeactivated?.Invoke(this, new DocumentCollectionEventArgs(active));
                active = value; DocumentActivated?.Invoke(this, new DocumentCollectionEventArgs(value));
            }
        }
        public Document CurrentDocument => active;
        public int Count => docs.Count;
        /// <summary>
        /// Always false here, so code that checks it behaves as if in document context even from a
        /// session command or a modeless dialog, where AutoCAD reports true.
        /// </summary>
        public bool IsApplicationContext => false;
        public event DocumentCollectionEventHandler DocumentCreated;
        public event DocumentCollectionEventHandler DocumentActivated;
        public event DocumentCollectionEventHandler DocumentToBeDeactivated;
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
        public event DocumentLockModeChangedEventHandler DocumentLockModeChanged;

        /// <summary>A new empty drawing, made active.</summary>
        public Document Add(string templateFileName) => Attach(new Document(new Database(true, false), "Drawing" + (docs.Count + 1) + ".dwg"));
        /// <summary>Opens a drawing file of the stand-in's format, made active.</summary>
        public Document Open(string fileName, bool forReadOnly = false, string password = null)
        {
            // forReadOnly is ignored and IsReadOnly stays false, whereas AutoCAD opens the drawing
            // read-only.
            var db = new Database(false, false);
            db.ReadDwgFile(fileName, FileShare.Read, true, password);
            return Attach(new Document(db, db.Filename));
        }
        private Document Attach(Document d)
        {
            docs.Add(d);
            DocumentCreated?.Invoke(this, new DocumentCollectionEventArgs(d));
            MdiActiveDocument = d;
            return d;
        }
        public Document GetDocument(Database db) => docs.FirstOrDefault(d => d.Database == db);
        internal void Close(Document d)
        {
            DocumentToBeDestroyed?.Invoke(this, new DocumentCollectionEventArgs(d));
            docs.Remove(d);
            if (active == d) { active = null; if (docs.Count > 0) MdiActiveDocument = docs[docs.Count - 1]; }
            DocumentDestroyed?.Invoke(this, new DocumentDestroyedEventArgs(d.Name));
        }
        internal void RaiseLockModeChanged(Document d, DocumentLockMode previous, DocumentLockMode current) => DocumentLockModeChanged?.Invoke(this, new DocumentLockModeChangedEventArgs(d, previous, current));
        public IEnumerator GetEnumerator() => docs.ToList().GetEnumerator();
    }

    public partial class Document
    {
        private DocumentLockMode lockMode = DocumentLockMode.NotLocked;
        internal Document(Database db, string name)
        {
            Database = db; Name = name;
            Editor = new Editor(this);
        }
        public Database Database { get; }
        public Editor Editor { get; }
        public string Name { get; private set; }
        public bool IsActive => Core.Application.DocumentManager.MdiActiveDocument == this;
        public bool IsReadOnly => false;
        public Hashtable UserData { get; } = new Hashtable();
        /// <summary>The commands running, as CMDNAMES shows them.</summary>
        public string CommandInProgress { get; internal set; } = "";
        internal DocumentLockMode LockMode
        {
            get => lockMode;
            set { var p = lockMode; lockMode = value; Core.Application.DocumentManager.RaiseLockModeChanged(this, p, value); }
        }
        public event CommandEventHandler CommandWillStart;
        public event CommandEventHandler CommandEnded;
        public event CommandEventHandler CommandCancelled;
        public event CommandEventHandler CommandFailed;
        public event EventHandler BeginDocumentClose;

        public DocumentLock LockDocument() => new DocumentLock(this, DocumentLockMode.Write);
        /// <summary>
        /// The command names and promptIfFails are ignored and locking never fails, whereas AutoCAD
        /// throws when the lock cannot be granted.
        /// </summary>
        public DocumentLock LockDocument(DocumentLockMode mode, string globalCommandName, string localCommandName, bool promptIfFails) => new DocumentLock(this, mode);
        /// <summary>Queues a command line to run after the current command, as if typed.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand) => StandIn.CommandLine.Queue(command);
        /// <summary>The COM automation document.</summary>
        public object AcadDocument => StandIn.Com.DocumentOf(this);
        public object GetAcadDocument() => AcadDocument;
        public void CloseAndDiscard() { BeginDocumentClose?.Invoke(this, EventArgs.Empty); Core.Application.DocumentManager.Close(this); }
        public void CloseAndSave(string fileName) { Database.SaveAs(fileName, DwgVersion.Current); CloseAndDiscard(); }

        internal void RaiseCommandWillStart(string name) { CommandInProgress = name; CommandWillStart?.Invoke(this, new CommandEventArgs(name)); }
        internal void RaiseCommandEnded(string name) { CommandEnded?.Invoke(this, new CommandEventArgs(name)); CommandInProgress = ""; }
        internal void RaiseCommandCancelled(string name) { CommandCancelled?.Invoke(this, new CommandEventArgs(name)); CommandInProgress = ""; }
        internal void RaiseCommandFailed(string name) { CommandFailed?.Invoke(this, new CommandEventArgs(name)); CommandInProgress = ""; }
        internal void Rename(string name) => Name = name;
        public event EventHandler LispWillStart;
        public event EventHandler LispCancelled;
        public event EventHandler LispEnded;
        internal void RaiseLispWillStart() => LispWillStart?.Invoke(this, EventArgs.Empty);
        internal void RaiseLispEnded() => LispEnded?.Invoke(this, EventArgs.Empty);
        internal void RaiseLispCancelled() => LispCancelled?.Invoke(this, EventArgs.Empty);
        public TransactionManager TransactionManager => Database.TransactionManager;
        private static long nextUnmanaged;
        /// <summary>Stand-in: a number of its own for each open document.</summary>
        public IntPtr UnmanagedObject { get; } = new IntPtr(System.Threading.Interlocked.Increment(ref nextUnmanaged));
    }
}
