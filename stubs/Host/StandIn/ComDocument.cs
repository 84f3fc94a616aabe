// Host stand-in: the COM automation application and documents of the CAD host and of its civil add-on (land
// application, document and database). They serve the same in-memory model as the managed side: a document's
// collections are lists of the drawing's objects, which are their own COM objects.
using System;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.DatabaseServices;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace StandIn
{
    public partial class ComApplication : AcadApplication, IAcadApplication
    {
        public AcadDocument ActiveDocument
        {
            get => ComDocument.Of(AcApp.DocumentManager.MdiActiveDocument);
            set => AcApp.DocumentManager.MdiActiveDocument = ((ComDocument)value).Document;
        }
        public string Version => AcApp.Version.ToString(2) + "s";
        /// <summary>The land, roadway and pipe applications of the civil add-on answer their ProgIDs ("AeccXUiLand.AeccApplication.n", ...); any other fails.</summary>
        public object GetInterfaceObject(string progId)
        {
            if (progId != null && progId.StartsWith("AeccXUiLand.AeccApplication", StringComparison.OrdinalIgnoreCase)) return ComAeccApplication.Instance;
            if (progId != null && progId.StartsWith("AeccXUiPipe.AeccPipeApplication", StringComparison.OrdinalIgnoreCase)) return ComPipeApplication.Instance;
            if (progId != null && progId.StartsWith("AeccXUiRoadway.AeccRoadwayApplication", StringComparison.OrdinalIgnoreCase)) return ComRoadwayApplication.Instance;
            throw new System.Runtime.InteropServices.COMException("cannot create " + progId);
        }
        IAeccApplication IAcadApplication.GetInterfaceObject(string progId) => (IAeccApplication)GetInterfaceObject(progId);
        void AcadApplication.ZoomWindow(object corner1, object corner2) => throw new NotImplementedException();
    }

    public sealed class ComAeccApplication : AeccApplication
    {
        public static ComAeccApplication Instance { get; } = new ComAeccApplication();
        public IAcadApplication Application => ComApplication.Instance;
        public AcadDocument ActiveDocument { get => ComApplication.Instance.ActiveDocument; set => ComApplication.Instance.ActiveDocument = value; }
        public void Init(IAcadApplication app) { }
    }

    public partial class ComDocument : AcadDocument, IAcadDocument, AeccDocument
    {
        private Database Db => Document.Database;
        public object ActiveLayer { get => Db.Clayer.Target; set => Db.Clayer = DBObject.FromAcadObject(value); }
        public object Blocks => ((BlockTable)Db.BlockTableId.Target).Com;
        public object Database => ComDatabase.Of(Db);
        public string FullName => System.IO.Path.GetFullPath(DrawingFile.Normalize(Document.Name));
        public string Path => System.IO.Path.GetDirectoryName(FullName);
        public string GetVariable(string name) => Convert.ToString(AcApp.GetSystemVariable(name), System.Globalization.CultureInfo.InvariantCulture);
        public object HandleToObject(object handle) => DBObject.ByHandleText(Db, Convert.ToString(handle)) ?? throw new ArgumentException("no object has handle " + handle);
        public AcadLayers Layers => (AcadLayers)Db.LayerTableId.Target;
        public AcadModelSpace ModelSpace => (AcadModelSpace)Db.ModelSpaceId.Target;
        /// <summary>The object with an old-style id (which is its handle).</summary>
        public object ObjectIdToObject(object id) => Db.TryGetObjectId(id is IntPtr p ? p.ToInt64() : Convert.ToInt64(id)).Target ?? throw new ArgumentException("no object has id " + id);
        public object ObjectIdToObject(long id) => ObjectIdToObject((object)id);
        public AeccPointGroups PointGroups => new ComPointGroups(Db);
        public AeccPoints Points => new ComPoints(Db);
        public AeccPointStyles PointStyles => new ComPointStyles(Db);
        public AeccLabelStyles PointLabelStyles => new ComLabelStyles(Db);
        public AeccPointDescriptionKeySets PointDescriptionKeySets => new ComKeySets(Db);
        public AeccSites Sites => new ComSites(Db);
        public object Settings => new Autodesk.Civil.Settings.SettingsRoot(Db);
        AeccSettingsRoot IAeccDocument.Settings => new Autodesk.Civil.Settings.SettingsRoot(Db);
        object IAeccDocument.GetVariable(string name) => AcApp.GetSystemVariable(name);
        /// <summary>The drawing's objects that are COM surfaces.</summary>
        public AeccSurfaces Surfaces => new ComSurfaces(Db);
        public AeccSurfaceStyles SurfaceStyles => new ComSurfaceStyles(Db);
        /// <summary>The drawing's alignments that belong to no site.</summary>
        public AeccAlignmentsSiteless AlignmentsSiteless => new ComAlignments(Db.Live<Alignment>().Where(a => a.SiteId.IsNull), Db);

        private bool objectSnapMode = true;
        /// <summary>Whether object snaps apply to points given through automation (the stand-in has no snapping).</summary>
        bool AcadDocument.ObjectSnapMode { get => objectSnapMode; set => objectSnapMode = value; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworks AcadDocument.PipeNetworks { get => PipeNetworks; set => throw new NotSupportedException(); }
        AcadSelectionSets AcadDocument.SelectionSets => SelectionSets;
        object AcadDocument.TextStyles { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object AcadDocument.Utility { get => new ComUtility(); set => throw new NotSupportedException(); }
        /// <summary>Sends text as if typed: it runs after the current command (a space or newline ends a line).</summary>
        void AcadDocument.SendCommand(string cmd) => CommandLine.Queue(cmd.Replace(" ", "\n"));
        AcadSelectionSets IAeccDocument.SelectionSets => SelectionSets;
        AeccProfileViewStyles IAeccDocument.ProfileViewStyles => new ComStyles<Autodesk.Civil.DatabaseServices.Styles.ProfileViewStyle>(Db);
        AeccAlignmentLabelStyleSets IAeccDocument.AlignmentLabelStyleSets => new ComStyles<Autodesk.Civil.DatabaseServices.Styles.AlignmentLabelSetStyle>(Db);
    }

    /// <summary>The civil add-on's database of a drawing: the same collections as its document.</summary>
    public sealed partial class ComDatabase : AeccDatabase, IAeccDatabase
    {
        private readonly Database db;
        private ComDatabase(Database database) { db = database; }
        public static ComDatabase Of(Database db) => new ComDatabase(db);
        public AeccPointGroups PointGroups => new ComPointGroups(db);
        public AeccLabelStyles PointLabelStyles => new ComLabelStyles(db);
        public AeccPoints Points => new ComPoints(db);
        public AeccPointStyles PointStyles => new ComPointStyles(db);
        public AeccSites Sites => new ComSites(db);
        public object Settings => new Autodesk.Civil.Settings.SettingsRoot(db);
        public AeccUserDefinedPropertyClassifications ParcelUserDefinedPropertyClassifications => new ComUDPClassifications(UDPClassification.Of(db, "Parcel"));
        public AeccSurfaces Surfaces => new ComSurfaces(db);
        public AeccSurfaceStyles SurfaceStyles => new ComSurfaceStyles(db);
        public AcadLayers Layers => (AcadLayers)db.LayerTableId.Target;

        /// <summary>The feature line styles, by position or name.</summary>
        public object FeatureLineStyles => new ComFeatureLineStyles(db);
        AeccProfileStyles AeccDatabase.LandProfileStyles { get => new ComStyles<Autodesk.Civil.DatabaseServices.Styles.ProfileStyle>(db); set => throw new NotSupportedException(); }
        public AcadModelSpace ModelSpace => (AcadModelSpace)db.ModelSpaceId.Target;
    }

    /// <summary>The block definitions of a drawing, by position or name.</summary>
    public sealed class ComBlocks : ComList<AcadBlock>, AcadBlocks
    {
        public ComBlocks(System.Collections.Generic.IEnumerable<BlockTableRecord> l) : base(l, b => b.Name) { }
        public AcadBlock Item(object index) => Find(index);
    }

    /// <summary>The alignments of a drawing, by position or name.</summary>
    public sealed class ComAlignments : ComList<AeccAlignment>, AeccAlignmentsSiteless, AeccAlignments
    {
        private readonly Database db; private readonly ObjectId site;
        public ComAlignments(System.Collections.Generic.IEnumerable<AeccAlignment> l, Database database = null, ObjectId siteId = default) : base(l, a => a.Name) { db = database; site = siteId; }
        /// <summary>An alignment of the lines and arcs of a polyline (given by its old-style id), in this collection's site.</summary>
        public AeccAlignment AddFromPolyline(string name, string layer, object polylineId, string style, string labelStyleSet, bool addCurvesBetweenTangents, bool eraseExisting)
        {
            var pl = db.TryGetObjectId(polylineId is IntPtr p ? p.ToInt64() : Convert.ToInt64(polylineId));
            if (!(pl.Target is Polyline) || pl.IsErased) throw new ArgumentException("the id is not a polyline's");
            var options = new PolylineOptions { PlineId = pl, AddCurvesBetweenTangents = addCurvesBetweenTangents, EraseExistingEntities = eraseExisting };
            var al = (Alignment)Alignment.Create(Autodesk.Civil.ApplicationServices.CivilDocument.GetCivilDocument(db), options, name, null, layer, style, labelStyleSet).Target;
            al.SiteId = site;
            return al;
        }
        public double Count { get => base.Count; set => throw new NotSupportedException(); }
        public AeccAlignment this[object i] => Find(i);
        AeccAlignment AeccAlignmentsSiteless.Add(string name, string layer, string style, string labelStyleSet) => Alignment.Add(db, ObjectId.Null, name, layer, style, labelStyleSet);
    }
}
