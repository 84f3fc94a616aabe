// Host stand-in: Autodesk.Gis.Map.Project.AttachedDrawings, part of the map add-on: the drawings attached to a project.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Gis.Map.Project
{
    public partial class AttachedDrawings : System.Collections.IEnumerable
    {
        private readonly List<AttachedDrawing> items;
        internal AttachedDrawings(IEnumerable<AttachedDrawing> drawings) { items = drawings.ToList(); }
        public int Count => items.Count;
        public AttachedDrawing this[int index] => items[index];
        public System.Collections.IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
