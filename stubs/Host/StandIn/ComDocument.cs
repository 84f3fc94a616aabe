// Host stand-in: the COM automation document of the host and of its civil add-on (AcadDocument, AeccDocument),
// served by the active drawing's database. Members nobody's job reaches yet say so when called.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

namespace StandIn
{
    public partial class ComDocument : AcadDocument, IAcadDocument, AeccDocument
    {
        internal Database Db => Document.Database;
        private static Exception NotServed(string member) => new NotImplementedException("the stand-in does not serve " + member + " yet");
        private ComDatabase database;
        public ComDatabase Database => database ?? (database = new ComDatabase(this));

        /// <summary>The object of a handle (hexadecimal text).</summary>
        public object HandleToObject(string handle)
        {
            var id = Db.TryGetObjectId(Convert.ToInt64(handle, 16));
            if (id.IsNull || id.IsErased) throw new System.Runtime.InteropServices.COMException("Unknown handle " + handle);
            return id.GetObject(OpenMode.ForRead);
        }
        /// <summary>The object of an old-style id (see ObjectId.OldIdPtr: the handle).</summary>
        public object ObjectIdToObject(object oldId) => HandleToObject(Convert.ToInt64(oldId).ToString("X"));

        public ComCollection<AeccSite> SiteCollection => new ComSites(Db);
        internal ComCollection<T> Objects<T>() where T : class => new ComCollection<T>(() => Db.AllObjects.Where(o => !o.IsErased).OfType<T>());

        // ---- AcadDocument
        object AcadDocument.ActiveLayer { get => throw NotServed("ActiveLayer"); set => throw NotServed("ActiveLayer"); }
        object AcadDocument.Blocks { get => throw NotServed("Blocks"); set => throw NotServed("Blocks"); }
        object AcadDocument.Database { get => Database; set { } }
        string AcadDocument.FullName { get => System.IO.Path.GetFullPath(Document.Name); set { } }
        string AcadDocument.GetVariable(string name) => Convert.ToString(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(name));
        object AcadDocument.HandleToObject(object handle) => HandleToObject(Convert.ToString(handle));
        AcadLayers AcadDocument.Layers { get => throw NotServed("Layers"); set => throw NotServed("Layers"); }
        AcadModelSpace AcadDocument.ModelSpace { get => (AcadModelSpace)Db.ModelSpaceId.GetObject(OpenMode.ForRead); set { } }
        object AcadDocument.ObjectIdToObject(object id) => ObjectIdToObject(id);
        bool AcadDocument.ObjectSnapMode { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworks AcadDocument.PipeNetworks { get => throw NotServed("PipeNetworks"); set => throw NotServed("PipeNetworks"); }
        AeccPointGroups AcadDocument.PointGroups { get => throw NotServed("PointGroups"); set => throw NotServed("PointGroups"); }
        AeccPoints AcadDocument.Points { get => throw NotServed("Points"); set => throw NotServed("Points"); }
        IEnumerable<AeccPointStyle> AcadDocument.PointStyles { get => Objects<AeccPointStyle>().Items; set { } }
        AcadSelectionSets AcadDocument.SelectionSets => SelectionSets;
        object AcadDocument.Settings { get => throw NotServed("Settings"); set => throw NotServed("Settings"); }
        object AcadDocument.TextStyles { get => throw NotServed("TextStyles"); set => throw NotServed("TextStyles"); }
        object AcadDocument.Utility { get => throw NotServed("Utility"); set => throw NotServed("Utility"); }
        string AcadDocument.Path { get => System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Document.Name)); set { } }
        void AcadDocument.SendCommand(string cmd) => CommandLine.Queue(cmd);

        // ---- IAcadDocument
        object IAcadDocument.Database { get => Database; set { } }

        // ---- AeccDocument
        object AeccDocument.AlignmentLabelStyleSets(int i) => throw NotServed("AlignmentLabelStyleSets");
        object AeccDocument.AlignmentsSiteless { get => throw NotServed("AlignmentsSiteless"); set { } }
        object AeccDocument.GetVariable(string name) => Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(name);
        AcadEntity AeccDocument.ObjectIdToObject(object id) => (AcadEntity)ObjectIdToObject(id);
        string AeccDocument.Path { get => ((AcadDocument)this).Path; set { } }
        IAeccPointDescriptionKeySets AeccDocument.PointDescriptionKeySets { get => throw NotServed("PointDescriptionKeySets"); set { } }
        object AeccDocument.PointGroups() => Objects<AeccPointGroup>();
        object AeccDocument.PointLabelStyles(string pointStyleName) => Objects<AeccLabelStyle>();
        AeccPoints AeccDocument.Points { get => throw NotServed("Points"); set { } }
        object AeccDocument.PointStyles { get => Objects<AeccPointStyle>(); set { } }
        IEnumerable<AeccProfileViewStyle> AeccDocument.ProfileViewStyles { get => Objects<AeccProfileViewStyle>().Items; set { } }
        object AeccDocument.SelectionSets { get => SelectionSets; set { } }
        object AeccDocument.Settings { get => throw NotServed("Settings"); set { } }
        AeccSites AeccDocument.Sites => new ComSites(Db);
        AeccSurfaces AeccDocument.Surfaces => new ComSurfaces(Db);
        object AeccDocument.SurfaceStyles { get => Objects<AeccSurfaceStyle>(); set { } }
    }
}
