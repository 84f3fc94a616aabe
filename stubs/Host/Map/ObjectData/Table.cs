// Host stand-in: Autodesk.Gis.Map.ObjectData.Table, part of the map add-on.
using System;

namespace Autodesk.Gis.Map.ObjectData
{
    public partial class Table
    {
        public object FieldDefinitions(int i) { throw new NotImplementedException(); }
    }
}
