// Host stand-in: Autodesk.Civil.DatabaseServices.PointGroupCollection, part of the civil add-on: the point groups
// of a drawing, by name.
using System;
using System.Collections;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PointGroupCollection : IEnumerable
    {
        /// <summary>
        /// Finds point groups by case-insensitive name; enumeration yields their ids with the
        /// all-points group last, and Add rejects empty or taken names.
        /// </summary>
        private readonly Database db;
        internal PointGroupCollection(Database database) { db = database; }
        private PointGroup Named(string name) => db.Live<PointGroup>().FirstOrDefault(g => string.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase));
        public int Count => db.Live<PointGroup>().Count();
        public IEnumerator GetEnumerator() => PointGroup.Listed(db).Select(g => g.ObjectId).ToList().GetEnumerator();
        public bool Contains(string name) => Named(name) != null;
        public ObjectId Item(string name) => Named(name)?.ObjectId ?? throw new ArgumentException("there is no point group " + name);
        public ObjectId Add(string name) => Add(db, name).ObjectId;
        internal static PointGroup Add(Database db, string name)
        {
            if (string.IsNullOrEmpty(name) || db.Live<PointGroup>().Any(g => string.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new ArgumentException("the point group " + name + " cannot be added");
            var g = new PointGroup { Name = name };
            db.AddObject(g, ObjectId.Null);
            return g;
        }
    }
}
