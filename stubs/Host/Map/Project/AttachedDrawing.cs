// Host stand-in: Autodesk.Gis.Map.Project.AttachedDrawing, part of the map add-on.
using System;

namespace Autodesk.Gis.Map.Project
{
    public partial class AttachedDrawing
    {
        public System.Collections.Specialized.StringCollection GetTableList(object allTables) { throw new NotImplementedException(); }
    }
}
