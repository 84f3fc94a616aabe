// Host stand-in: Autodesk.Gis.Map.Project.AttachedDrawings, part of the map add-on.
using System;

namespace Autodesk.Gis.Map.Project
{
    public partial class AttachedDrawings : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
}
