// Host stand-in: the COM automation side of the host. Its application and documents are served by the
// same in-memory model as the managed side.
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace StandIn
{
    public static partial class Com
    {
        /// <summary>The automation application object.</summary>
        public static object Application => ComApplication.Instance;
        /// <summary>The automation document of a document.</summary>
        public static object DocumentOf(Document doc) => ComDocument.Of(doc);
    }

    /// <summary>The automation application; the civil add-on's application object (GetInterfaceObject) is the same object.</summary>
    public partial class ComApplication : AcadApplication, Autodesk.AECC.Interop.UiLand.IAeccApplication, Autodesk.AECC.Interop.UiLand.AeccApplication
    {
        public static ComApplication Instance { get; } = new ComApplication();

        /// <summary>The active document's automation document.</summary>
        public AcadDocument ActiveDocument
        {
            get => ComDocument.Of(AcApp.DocumentManager.MdiActiveDocument);
            set => AcApp.DocumentManager.MdiActiveDocument = ((ComDocument)value).Document;
        }
        object Autodesk.AECC.Interop.UiLand.AeccApplication.ActiveDocument { get => ActiveDocument; set => ActiveDocument = (AcadDocument)value; }

        /// <summary>The civil add-on's application objects ("AeccXUiLand.AeccApplication.n") are this object.</summary>
        public object GetInterfaceObject(string progId)
        {
            if (progId.StartsWith("AeccXUiLand.AeccApplication", StringComparison.OrdinalIgnoreCase)) return this;
            throw new System.Runtime.InteropServices.COMException("Problem in loading application " + progId);
        }

        public string Version { get => AcApp.Version.ToString(); set => throw new InvalidOperationException("Version is read-only"); }
        public void ZoomWindow(object corner1, object corner2) { }
        Autodesk.AutoCAD.Interop.IAcadApplication Autodesk.AECC.Interop.UiLand.IAeccApplication.Application => throw new NotImplementedException();
        void Autodesk.AECC.Interop.UiLand.IAeccApplication.Init(Autodesk.AutoCAD.Interop.IAcadApplication acad) { }
    }

    /// <summary>The automation document of a document: objects by handle or id are the drawing's own objects.</summary>
    public partial class ComDocument : AcadDocument, Autodesk.AECC.Interop.UiLand.AeccDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument
    {
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<Document, ComDocument> map = new System.Runtime.CompilerServices.ConditionalWeakTable<Document, ComDocument>();
        private ComDocument(Document d) { Document = d; }
        public Document Document { get; }
        public static ComDocument Of(Document d) => d == null ? null : map.GetValue(d, x => new ComDocument(x));

        /// <summary>The object with a handle (hexadecimal text); fails for an unknown or erased handle.</summary>
        public object HandleToObject(object handle)
        {
            var id = Document.Database.TryGetObjectId(Convert.ToInt64(Convert.ToString(handle), 16));
            if (id.IsNull || id.IsErased) throw new System.Runtime.InteropServices.COMException("Unknown handle " + handle);
            return id.GetObject(OpenMode.ForRead);
        }

        /// <summary>The object with an old-style id (here the handle, see ObjectId.OldIdPtr).</summary>
        public object ObjectIdToObject(object oldId)
        {
            long h = oldId is IntPtr p ? p.ToInt64() : Convert.ToInt64(oldId);
            var id = Document.Database.TryGetObjectId(h);
            if (id.IsNull || id.IsErased) throw new System.Runtime.InteropServices.COMException("Unknown object id " + h);
            return id.GetObject(OpenMode.ForRead);
        }
        Autodesk.AutoCAD.Interop.Common.AcadEntity Autodesk.AECC.Interop.UiLand.AeccDocument.ObjectIdToObject(object oldId) => (Autodesk.AutoCAD.Interop.Common.AcadEntity)ObjectIdToObject(oldId);

        object Autodesk.AECC.Interop.UiLand.IAeccDocument.ObjectIdToObject(long oldId) => ObjectIdToObject(oldId);

        /// <summary>The civil drawing settings (the ambient elevation precision comes from the drawing).</summary>
        Autodesk.AECC.Interop.Land.AeccSettingsRoot Autodesk.AECC.Interop.UiLand.IAeccDocument.Settings => new ComSettingsRoot(Document.Database);
        /// <summary>The geometry helpers of the automation utility object.</summary>
        object AcadDocument.Utility { get => new ComUtility(); set => throw new InvalidOperationException("Utility is read-only"); }

        /// <summary>The drawing's full file name (the document name for a drawing never saved).</summary>
        public string FullName { get => Document.Database.Filename.Length > 0 ? Document.Database.Filename : Document.Name; set => throw new InvalidOperationException("FullName is read-only"); }
    }

    // members of the automation interfaces no job has reached yet
    public partial class ComDocument
    {
        object AcadDocument.ActiveLayer { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object AcadDocument.Blocks { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object AcadDocument.Database { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        string AcadDocument.GetVariable(string arg0) => throw new NotImplementedException();
        Autodesk.AutoCAD.Interop.Common.AcadLayers AcadDocument.Layers { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        Autodesk.AutoCAD.Interop.Common.AcadModelSpace AcadDocument.ModelSpace { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        bool AcadDocument.ObjectSnapMode { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworks AcadDocument.PipeNetworks { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        Autodesk.AECC.Interop.Land.AeccPointGroups AcadDocument.PointGroups { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        Autodesk.AECC.Interop.Land.AeccPoints AcadDocument.Points { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccPointStyle> AcadDocument.PointStyles { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object AcadDocument.SelectionSets(string arg0) => throw new NotImplementedException();
        object AcadDocument.Settings { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object AcadDocument.TextStyles { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        string AcadDocument.Path { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        void AcadDocument.SendCommand(string cmd) => throw new NotImplementedException();
        object Autodesk.AECC.Interop.UiLand.AeccDocument.AlignmentLabelStyleSets(int arg0) => throw new NotImplementedException();
        object Autodesk.AECC.Interop.UiLand.AeccDocument.AlignmentsSiteless { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.GetVariable(string arg0) => throw new NotImplementedException();
        string Autodesk.AECC.Interop.UiLand.AeccDocument.Path { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets Autodesk.AECC.Interop.UiLand.AeccDocument.PointDescriptionKeySets { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.PointGroups() => throw new NotImplementedException();
        object Autodesk.AECC.Interop.UiLand.AeccDocument.PointLabelStyles(string pointStyleName) => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccPoints Autodesk.AECC.Interop.UiLand.AeccDocument.Points { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.PointStyles { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccProfileViewStyle> Autodesk.AECC.Interop.UiLand.AeccDocument.ProfileViewStyles { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.SelectionSets { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.Settings { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.Sites { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.UiLand.AeccDocument.Surfaces(string text) => throw new NotImplementedException();
        object Autodesk.AECC.Interop.UiLand.AeccDocument.SurfaceStyles { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        Autodesk.AutoCAD.Interop.AcadSelectionSets Autodesk.AECC.Interop.UiLand.IAeccDocument.SelectionSets => throw new NotImplementedException();
        string Autodesk.AECC.Interop.UiLand.IAeccDocument.Path => throw new NotImplementedException();
        object Autodesk.AECC.Interop.UiLand.IAeccDocument.GetVariable(string name) => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccSurfaceStyles Autodesk.AECC.Interop.UiLand.IAeccDocument.SurfaceStyles => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccProfileViewStyles Autodesk.AECC.Interop.UiLand.IAeccDocument.ProfileViewStyles => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccLabelStyles Autodesk.AECC.Interop.UiLand.IAeccDocument.PointLabelStyles => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccPointStyles Autodesk.AECC.Interop.UiLand.IAeccDocument.PointStyles => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccPoints Autodesk.AECC.Interop.UiLand.IAeccDocument.Points => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySets Autodesk.AECC.Interop.UiLand.IAeccDocument.PointDescriptionKeySets => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccPointGroups Autodesk.AECC.Interop.UiLand.IAeccDocument.PointGroups => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccSurfaces Autodesk.AECC.Interop.UiLand.IAeccDocument.Surfaces => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccSites Autodesk.AECC.Interop.UiLand.IAeccDocument.Sites => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyleSets Autodesk.AECC.Interop.UiLand.IAeccDocument.AlignmentLabelStyleSets => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless Autodesk.AECC.Interop.UiLand.IAeccDocument.AlignmentsSiteless => throw new NotImplementedException();
    }
}

namespace StandIn
{
    /// <summary>The civil drawing settings: GeneralSettings.AmbientSettings holds the ambient precisions and units of the drawing.</summary>
    public sealed class ComSettingsRoot : Autodesk.AECC.Interop.Land.AeccSettingsRoot
    {
        private readonly Database db;
        internal ComSettingsRoot(Database database) { db = database; }
        public object GeneralSettings
        {
            get
            {
                var s = Autodesk.Civil.Settings.CivilDrawingSettings.Of(db);
                var unit = s.DrawingUnits == Autodesk.Civil.Settings.DrawingUnitType.Feet ? Autodesk.AECC.Interop.Land.AeccCoordinateUnitType.aeccCoordinateUnitFoot : Autodesk.AECC.Interop.Land.AeccCoordinateUnitType.aeccCoordinateUnitMeter;
                return new ComSettingsNode(("AmbientSettings", new ComSettingsNode(
                    ("ElevationSettings", new ComSettingsNode(("Precision", new ComSettingValue(s.ElevationPrecision)))),
                    ("DistanceSettings", new ComSettingsNode(("Precision", new ComSettingValue(s.DistancePrecision)), ("Unit", new ComSettingValue(unit)))),
                    ("GradeSlopeSettings", new ComSettingsNode(("Precision", new ComSettingValue(s.SlopePrecision)))))));
            }
            set => throw new InvalidOperationException("read-only");
        }
        public object DrawingSettings { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
    }

    /// <summary>A group of the automation settings tree; callers reach its children by late binding.</summary>
    public sealed class ComSettingsNode
    {
        private readonly System.Collections.Generic.Dictionary<string, object> children = new System.Collections.Generic.Dictionary<string, object>();
        internal ComSettingsNode(params (string name, object value)[] items) { foreach (var i in items) children[i.name] = i.value; }
        public object AmbientSettings => Child(nameof(AmbientSettings));
        public object ElevationSettings => Child(nameof(ElevationSettings));
        public object DistanceSettings => Child(nameof(DistanceSettings));
        public object GradeSlopeSettings => Child(nameof(GradeSlopeSettings));
        public object Precision => Child(nameof(Precision));
        public object Unit => Child(nameof(Unit));
        private object Child(string n) => children.TryGetValue(n, out var v) ? v : throw new NotImplementedException(n);
    }

    public sealed class ComSettingValue
    {
        internal ComSettingValue(object value) { Value = value; }
        public object Value { get; }
    }

    /// <summary>The automation utility's plane geometry: angles from the X axis and polar points.</summary>
    public sealed class ComUtility : AcadUtility
    {
        public double AngleFromXAxis(double[] from, double[] to) { var a = Math.Atan2(to[1] - from[1], to[0] - from[0]); return a < 0 ? a + 2 * Math.PI : a; }
        public double[] PolarPoint(double[] from, double angle, double distance) => new[] { from[0] + distance * Math.Cos(angle), from[1] + distance * Math.Sin(angle), from.Length > 2 ? from[2] : 0 };
    }
}
