// Host stand-in: Autodesk.Gis.Map.ObjectData.Tables, part of the map add-on: the object-data tables a project
// sees, those of its drawing and those of the drawings attached to it.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Gis.Map.ObjectData
{
    public partial class Tables : System.Collections.IEnumerable
    {
        private readonly Database db;
        internal Tables(Database database) { db = database; }
        private List<Table> All()
        {
            var list = db.Live<Table>().ToList();
            foreach (var ad in db.Live<Autodesk.Gis.Map.Project.AttachedDrawing>())
                list.AddRange(ad.ReadTables().Where(t => !list.Any(l => string.Equals(l.Name, t.Name, StringComparison.OrdinalIgnoreCase))));
            return list;
        }
        public System.Collections.IEnumerator GetEnumerator() => All().GetEnumerator();
        public Table this[string name] => All().FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.KeyNotFound, "no object-data table named " + name);
        public System.Collections.Specialized.StringCollection GetTableNames()
        {
            var s = new System.Collections.Specialized.StringCollection();
            s.AddRange(All().Select(t => t.Name).ToArray());
            return s;
        }
    }
}
