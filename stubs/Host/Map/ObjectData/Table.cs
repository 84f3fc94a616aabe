// Host stand-in: Autodesk.Gis.Map.ObjectData.Table, part of the map add-on: an object-data table defined in a
// drawing (saved with it: its name and the names of its fields).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Gis.Map.ObjectData
{
    public partial class Table : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public string Name { get; set; } = "";
        /// <summary>Stand-in only: the field names, in order.</summary>
        public List<string> Fields { get; set; } = new List<string>();
        public FieldDefinitions FieldDefinitions => new FieldDefinitions(Fields.Select(f => new FieldDefinition(f)));
    }

    public partial class FieldDefinitions
    {
        private readonly List<FieldDefinition> items;
        internal FieldDefinitions(IEnumerable<FieldDefinition> fields) { items = fields.ToList(); }
        public int Count => items.Count;
        public FieldDefinition this[int index] => items[index];
    }

    public partial class FieldDefinition
    {
        internal FieldDefinition(string name) { Name = name; }
        public string Name { get; }
    }
}
