// Host stand-in: the map add-on's application, its active project and drawing set.
using System;

namespace Autodesk.Gis.Map
{
    public partial class HostMapApplicationServices
    {
        public static MapApplication Application { get; } = new MapApplication();
    }
    public partial class MapApplication
    {
        public ProjectModel ActiveProject { get; } = new ProjectModel();
    }
    public partial class ProjectModel
    {
        public Autodesk.Gis.Map.ObjectData.Tables ODTables { get; } = new Autodesk.Gis.Map.ObjectData.Tables();
        public Autodesk.Gis.Map.Project.DrawingSet DrawingSet { get; } = new Autodesk.Gis.Map.Project.DrawingSet();
    }
}

namespace Autodesk.Gis.Map.Project
{
    public partial class DrawingSet
    {
        public AttachedDrawings AllAttachedDrawings { get; } = new AttachedDrawings();
        public int DirectDrawingsCount { get; set; }
    }
}
