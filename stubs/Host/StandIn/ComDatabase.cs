// Host stand-in: the COM automation database of the civil add-on (AeccDatabase, IAeccDatabase), served by the
// drawing's database. Members nobody's job reaches yet say so when called.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;

namespace StandIn
{
    public partial class ComDatabase : AeccDatabase, IAeccDatabase
    {
        private readonly ComDocument doc;
        internal ComDatabase(ComDocument d) { doc = d; }
        private Database Db => doc.Db;
        private static Exception NotServed(string member) => new NotImplementedException("the stand-in does not serve " + member + " yet");

        /// <summary>The feature line styles (Item by position or name).</summary>
        public ComCollection<AeccFeatureLineStyle> FeatureLineStyles => doc.Objects<AeccFeatureLineStyle>();

        // ---- AeccDatabase
        AeccProfileStyles AeccDatabase.LandProfileStyles { get => throw NotServed("LandProfileStyles"); set { } }
        object AeccDatabase.Layers() => throw NotServed("Layers");
        object AeccDatabase.ModelSpace { get => Db.ModelSpaceId.GetObject(OpenMode.ForRead); set { } }
        IEnumerable<AeccPointGroup> AeccDatabase.PointGroups { get => doc.Objects<AeccPointGroup>().Items; set { } }
        IEnumerable<AeccLabelStyle> AeccDatabase.PointLabelStyles { get => doc.Objects<AeccLabelStyle>().Items; set { } }
        object AeccDatabase.Points { get => throw NotServed("Points"); set { } }
        object AeccDatabase.Settings { get => throw NotServed("Settings"); set { } }
        object AeccDatabase.Surfaces { get => new ComSurfaces(Db); set { } }
        AeccSurfaceStyle AeccDatabase.SurfaceStyles(int i) => doc.Objects<AeccSurfaceStyle>().Item(i);

        // ---- IAeccDatabase
        AeccAlignmentLabelStyles IAeccDatabase.AlignmentLabelStyles { get => throw NotServed("AlignmentLabelStyles"); set { } }
        AeccAlignmentStyles IAeccDatabase.AlignmentStyles() => throw NotServed("AlignmentStyles");
        AeccParcelLabelStyles IAeccDatabase.ParcelLabelStyles() => throw NotServed("ParcelLabelStyles");
        AeccParcelStyles IAeccDatabase.ParcelStyles() => throw NotServed("ParcelStyles");
        AeccUserDefinedPropertyClassification IAeccDatabase.ParcelUserDefinedPropertyClassifications(int j) => throw NotServed("ParcelUserDefinedPropertyClassifications");
        AeccPointGroups IAeccDatabase.PointGroups { get => throw NotServed("PointGroups"); set { } }
        AeccLabelStyles IAeccDatabase.PointLabelStyles { get => throw NotServed("PointLabelStyles"); set { } }
        AeccPoints IAeccDatabase.Points { get => throw NotServed("Points"); set { } }
        AeccPointStyles IAeccDatabase.PointStyles { get => throw NotServed("PointStyles"); set { } }
        AeccSites IAeccDatabase.Sites => new ComSites(Db);
        AeccSurfaces IAeccDatabase.Surfaces { get => new ComSurfaces(Db); set { } }
        AeccSurfaceStyles IAeccDatabase.SurfaceStyles() => throw NotServed("SurfaceStyles");
        object IAeccDatabase.ModelSpace { get => Db.ModelSpaceId.GetObject(OpenMode.ForRead); set { } }
    }

    /// <summary>The surfaces of a drawing: its objects that serve AeccSurface.</summary>
    public partial class ComSurfaces : ComCollection<AeccSurface>, AeccSurfaces
    {
        public ComSurfaces(Database db) : base(() => db.AllObjects.Where(o => !o.IsErased).OfType<AeccSurface>()) { }
        AeccTinSurface AeccSurfaces.AddTinSurface(AeccTinCreationData tinData) => throw new NotImplementedException("the stand-in does not serve AddTinSurface yet");
        AeccSurface AeccSurfaces.AddTinVolumeSurface(AeccTinVolumeCreationData data) => throw new NotImplementedException("the stand-in does not serve AddTinVolumeSurface yet");
        double AeccSurfaces.Count { get => Count; set { } }
        object AeccSurfaces.this[object i] => Item(i);
        void AeccSurfaces.Remove(string name) => ((DBObject)Item(name)).Erase();
    }
}
