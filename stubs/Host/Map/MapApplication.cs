// Host stand-in: the map add-on's application, its active project and drawing set. The project of the active
// drawing holds that drawing's object-data tables and the drawings attached to it (both saved in the drawing).
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Gis.Map
{
    public partial class HostMapApplicationServices
    {
        public static MapApplication Application { get; } = new MapApplication();
    }
    public partial class MapApplication
    {
        /// <summary>The project of the working drawing.</summary>
        public ProjectModel ActiveProject => new ProjectModel(HostApplicationServices.WorkingDatabase);
    }
    public partial class ProjectModel
    {
        private readonly Database db;
        internal ProjectModel(Database database) { db = database; }
        public Autodesk.Gis.Map.ObjectData.Tables ODTables => new Autodesk.Gis.Map.ObjectData.Tables(db);
        public Autodesk.Gis.Map.Project.DrawingSet DrawingSet => new Autodesk.Gis.Map.Project.DrawingSet(db);
    }
}

namespace Autodesk.Gis.Map.Constants
{
    public enum TableType { ObjectDataTable = 0, LinkTemplate = 1, AllTables = 2 }
}

namespace Autodesk.Gis.Map.Project
{
    public partial class DrawingSet
    {
        private readonly Database db;
        internal DrawingSet(Database database) { db = database; }
        public AttachedDrawings AllAttachedDrawings => new AttachedDrawings(db.Live<AttachedDrawing>());
        /// <summary>The drawings attached to this drawing itself (all of them: nested attachments are not modelled).</summary>
        public int DirectDrawingsCount => db.Live<AttachedDrawing>().Count();
    }
}
