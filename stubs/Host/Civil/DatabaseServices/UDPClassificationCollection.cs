// Host stand-in: Autodesk.Civil.DatabaseServices.UDPClassificationCollection, part of the civil add-on: the
// classifications of a drawing for one kind of object.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPClassificationCollection : IEnumerable
    {
        private readonly List<UDPClassification> items;
        internal UDPClassificationCollection(Database db, string appliesTo) { items = UDPClassification.Of(db, appliesTo); }
        public int Count => items.Count;
        public UDPClassification this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
