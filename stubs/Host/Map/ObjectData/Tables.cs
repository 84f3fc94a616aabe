// Host stand-in: Autodesk.Gis.Map.ObjectData.Tables, part of the map add-on.
using System;

namespace Autodesk.Gis.Map.ObjectData
{
    public partial class Tables : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
        public object this[object index] { get { throw new NotImplementedException(); } }
        public System.Collections.Specialized.StringCollection GetTableNames() { throw new NotImplementedException(); }
    }
}
