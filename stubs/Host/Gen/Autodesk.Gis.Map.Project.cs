using System;

namespace Autodesk.Gis.Map.Project
{
    public partial class AttachedDrawing
    {
            public System.Collections.Specialized.StringCollection GetTableList(object allTables) { throw new NotImplementedException(); }
    }
    public partial class AttachedDrawings : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
}
