// Host stand-in: the pipe side of the civil add-on's COM automation: the pipe application and the pipe document
// and database faces of a drawing (its pipe networks, parts lists and pipe and structure styles), the collections
// of networks, pipes, structures, part sizes and parts lists, and the end points of pipes and structures, which
// move the part when written.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AECC.Interop.UiPipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace StandIn
{
    public sealed class ComPipeApplication : IAeccPipeApplication, AeccPipeApplication
    {
        public static ComPipeApplication Instance { get; } = new ComPipeApplication();
        public AcadDocument ActiveDocument { get => ComApplication.Instance.ActiveDocument; set => ComApplication.Instance.ActiveDocument = value; }
        IAeccPipeDocument AeccPipeApplication.ActiveDocument { get => (IAeccPipeDocument)ActiveDocument; set => ActiveDocument = (AcadDocument)value; }
        public IAcadApplication Application => ComApplication.Instance;
        /// <summary>
        /// Init ignores its argument and does nothing in this stub, whereas the civil add-on's
        /// application object uses Init to initialize itself against the given CAD application.
        /// </summary>
        public void Init(IAcadApplication app) { }
    }

    public partial class ComDocument : IAeccPipeDocument, AeccPipeDocument
    {
        public AeccPipeNetworks PipeNetworks => new ComPipeNetworks(Db.Live<Network>());
        AeccPipeNetworks AeccPipeDocument.PipeNetworks { get => PipeNetworks; set => throw new NotSupportedException(); }
        AeccSettingsRoot IAeccPipeDocument.Settings => new Autodesk.Civil.Settings.SettingsRoot(Db);
        IAeccPipeDatabase IAeccPipeDocument.Database { get => ComDatabase.Of(Db); set => throw new NotSupportedException(); }
    }

    public sealed partial class ComDatabase : IAeccPipeDatabase
    {
        public AeccPipeNetworks PipeNetworks => new ComPipeNetworks(db.Live<Network>());
        public AeccPipeStyles PipeStyles => new ComPipeStyles(PartStyles.All<PipeStyle>(db));
        public AeccStructureStyles StructureStyles => new ComStructureStyles(PartStyles.All<StructureStyle>(db));
    }

    public sealed class ComPipeNetworks : ComList<AeccPipeNetwork>, AeccPipeNetworks
    {
        public ComPipeNetworks(IEnumerable<AeccPipeNetwork> l) : base(l, n => n.Name) { }
        public AeccPipeNetwork Item(object i) => Find(i);
    }

    public sealed class ComPipes : ComList<AeccPipe>, AeccPipes
    {
        public ComPipes(IEnumerable<AeccPipe> l) : base(l, p => p.Name) { }
        public AeccPipe Item(object i) => Find(i);
    }

    public sealed class ComStructures : ComList<AeccStructure>, AeccStructures
    {
        public ComStructures(IEnumerable<AeccStructure> l) : base(l, s => s.Name) { }
        public AeccStructure Item(object i) => Find(i);
    }

    public sealed class ComSizeFilters : ComList<AeccPartSizeFilter>, AeccPartSizeFilters
    {
        public ComSizeFilters(IEnumerable<AeccPartSizeFilter> l) : base(l, s => s.Name) { }
        double AeccPartSizeFilters.Count => Count;
        public AeccPartSizeFilter Item(object i) => Find(i);
    }

    public sealed class ComPartLists : ComList<AeccPartList>, AeccPartLists
    {
        public ComPartLists(IEnumerable<AeccPartList> l) : base(l, p => p.Name) { }
        double AeccPartLists.Count => Count;
        public AeccPartList Item(object i) => Find(i);
    }

    /// <summary>An end of a pipe's centre line: writing a coordinate moves that end.</summary>
    public sealed class ComPipeEnd : AeccGeoEntityPosition
    {
        private readonly Pipe pipe; private readonly bool start;
        internal ComPipeEnd(Pipe p, bool isStart) { pipe = p; start = isStart; }
        private Point3d P { get => start ? pipe.StartPoint : pipe.EndPoint; set { pipe.UpgradeOpen(); if (start) pipe.StartPoint = value; else pipe.EndPoint = value; } }
        public double X { get => P.X; set => P = new Point3d(value, P.Y, P.Z); }
        public double Y { get => P.Y; set => P = new Point3d(P.X, value, P.Z); }
        public double Z { get => P.Z; set => P = new Point3d(P.X, P.Y, value); }
        public void GetPoint(out double x, out double y, out double z) { x = X; y = Y; z = Z; }
    }

    /// <summary>The location of a structure: writing a coordinate moves it.</summary>
    public sealed class ComStructurePosition : AeccGeoEntityPosition
    {
        private readonly Structure s;
        internal ComStructurePosition(Structure structure) { s = structure; }
        private Point3d P { get => s.Location; set { s.UpgradeOpen(); s.Location = value; } }
        public double X { get => P.X; set => P = new Point3d(value, P.Y, P.Z); }
        public double Y { get => P.Y; set => P = new Point3d(P.X, value, P.Z); }
        public double Z { get => P.Z; set => P = new Point3d(P.X, P.Y, value); }
        public void GetPoint(out double x, out double y, out double z) { x = X; y = Y; z = Z; }
    }
}

namespace StandIn
{
    public partial class ComDocument
    {
        /// <summary>The stand-in draws nothing, so a regeneration has nothing to redo.</summary>
        public void Regen(object which) { }
    }
}
