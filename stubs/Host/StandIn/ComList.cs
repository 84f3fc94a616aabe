// Host stand-in: the COM automation collections of the civil add-on (points, point groups, styles, key sets,
// sites, parcels, user-defined properties): a list of the model's objects, by position or by name.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;

namespace StandIn
{
    public class ComList<T> : IEnumerable
    {
        protected readonly List<T> items;
        private readonly Func<T, string> nameOf;
        public ComList(IEnumerable<T> list, Func<T, string> name = null) { items = list.ToList(); nameOf = name; }
        public int Count => items.Count;
        /// <summary>An item by position, or by name (any case); a missing one fails as the host does.</summary>
        public T Find(object index)
        {
            if (index is string s && nameOf != null)
            {
                foreach (var i in items) if (string.Equals(nameOf(i), s, StringComparison.OrdinalIgnoreCase)) return i;
                throw new ArgumentException("there is no item named " + s);
            }
            int n = Convert.ToInt32(index);
            if (n < 0 || n >= items.Count) throw new ArgumentException("there is no item " + n);
            return items[n];
        }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public sealed class ComUDPs : ComList<AeccUserDefinedProperty>, AeccUserDefinedProperties
    {
        public ComUDPs(IEnumerable<AeccUserDefinedProperty> l) : base(l, p => p.Name) { }
        public AeccUserDefinedProperty this[int index] => Find(index);
    }

    public sealed class ComUDPClassifications : ComList<AeccUserDefinedPropertyClassification>, AeccUserDefinedPropertyClassifications
    {
        public ComUDPClassifications(IEnumerable<AeccUserDefinedPropertyClassification> l) : base(l, c => c.Name) { }
        public AeccUserDefinedPropertyClassification this[int index] => Find(index);
    }
}

namespace StandIn
{
    using Autodesk.AECC.Interop.Land;
    using Autodesk.Civil.DatabaseServices;

    public sealed class ComParcels : ComList<AeccParcel>, AeccParcels
    {
        public ComParcels(IEnumerable<Parcel> l) : base(l.Cast<AeccParcel>(), p => p.Name) { }
        public AeccParcel this[int index] => Find(index);
        public object Properties => new ParcelProperties(items);

        /// <summary>Settings applied to all the parcels of a site at once.</summary>
        public sealed class ParcelProperties
        {
            private readonly List<AeccParcel> parcels;
            internal ParcelProperties(List<AeccParcel> l) { parcels = l; }
            /// <summary>Gives every parcel (ApplyAll) the named classification; ApplyNone leaves them as they are.</summary>
            public void SetUserDefinedPropertyClassification(AeccUDPClassificationApplyWay way, string name)
            {
                if (way == AeccUDPClassificationApplyWay.aeccUDPClassificationApplyNone) return;
                foreach (Parcel p in parcels) p.UDPClassificationName = name ?? "";
            }
        }
    }

    public sealed class ComSites : ComList<AeccSite>, AeccSites
    {
        private readonly Autodesk.AutoCAD.DatabaseServices.Database db;
        public ComSites(Autodesk.AutoCAD.DatabaseServices.Database database) : base(database.Live<Site>().Cast<AeccSite>(), s => s.Name) { db = database; }
        public AeccSite this[object index] => Find(index);
        public AeccSite Add(string name)
        {
            if (string.IsNullOrEmpty(name) || items.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("the site " + name + " cannot be added");
            var s = new Site { Name = name };
            db.AddObject(s, Autodesk.AutoCAD.DatabaseServices.ObjectId.Null);
            items.Add(s);
            return s;
        }
    }
}

namespace StandIn
{
    using Autodesk.AECC.Interop.Land;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.Civil.DatabaseServices;
    using Autodesk.Civil.DatabaseServices.Styles;

    public sealed class ComPoints : ComList<AeccPoint>, AeccPoints
    {
        private readonly Database db;
        public ComPoints(Database database) : base(database.Live<CogoPoint>().OrderBy(p => p.PointNumber).Cast<AeccPoint>(), p => p.Name) { db = database; }
        public AeccPoint this[object index] => Find(index);
        public AeccPoint Find(int number) => items.FirstOrDefault(p => p.Number == number);
        public AeccPoint Add(double[] coord) => CogoPointCollection.Add(db, new Autodesk.AutoCAD.Geometry.Point3d(coord[0], coord[1], coord.Length > 2 ? coord[2] : 0), "");
    }

    public sealed class ComPointGroups : ComList<AeccPointGroup>, AeccPointGroups
    {
        private readonly Database db;
        public ComPointGroups(Database database) : base(PointGroup.Listed(database).Cast<AeccPointGroup>(), g => g.Name) { db = database; }
        public AeccPointGroup this[object index] => Find(index);
        public AeccPointGroup Add(string name) => PointGroupCollection.Add(db, name);
    }

    public sealed class ComPointStyles : ComList<AeccPointStyle>, AeccPointStyles
    {
        private readonly Database db;
        public ComPointStyles(Database database) : base(database.Live<PointStyle>().Cast<AeccPointStyle>(), s => s.Name) { db = database; }
        public AeccPointStyle this[object index] => Find(index);
        public AeccPointStyle Add(string name) => Styles.Add(db, new PointStyle { Name = name });
        public new System.Collections.IEnumerator GetEnumerator() => base.GetEnumerator();
    }

    public sealed class ComLabelStyles : ComList<AeccLabelStyle>, AeccLabelStyles, AeccPointLabelStyles
    {
        object AeccPointLabelStyles.this[object index] => Find(index);
        private readonly Database db;
        public ComLabelStyles(Database database) : base(database.Live<PointLabelStyle>().Cast<AeccLabelStyle>(), s => s.Name) { db = database; }
        public AeccLabelStyle this[object index] => Find(index);
        public AeccLabelStyle Add(string name) => Styles.Add(db, new PointLabelStyle { Name = name });
    }

    public sealed class ComKeySets : ComList<AeccPointDescriptionKeySet>, AeccPointDescriptionKeySets
    {
        private readonly Database db;
        public ComKeySets(Database database) : base(database.Live<PointDescriptionKeySet>().Cast<AeccPointDescriptionKeySet>(), s => s.Name) { db = database; }
        public AeccPointDescriptionKeySet Item(object index) => Find(index);
        public AeccPointDescriptionKeySet Add(string name)
        {
            if (string.IsNullOrEmpty(name) || items.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("the key set " + name + " cannot be added");
            var s = new PointDescriptionKeySet { Name = name };
            db.AddObject(s, ObjectId.Null);
            return s;
        }
    }

    internal static class Styles
    {
        /// <summary>Adds a named style; a name already used by a style of the kind fails.</summary>
        internal static T Add<T>(Database db, T style) where T : StyleBase
        {
            if (string.IsNullOrEmpty(style.Name) || db.Live<T>().Any(s => string.Equals(s.Name, style.Name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("the style " + style.Name + " cannot be added");
            db.AddObject(style, ObjectId.Null);
            return style;
        }
    }
}

namespace StandIn
{
    using Autodesk.AECC.Interop.Land;
    using Autodesk.Civil.DatabaseServices.Styles;

    /// <summary>The feature line styles of a drawing, by position or name.</summary>
    public sealed class ComFeatureLineStyles : ComList<AeccFeatureLineStyle>
    {
        public ComFeatureLineStyles(Autodesk.AutoCAD.DatabaseServices.Database database) : base(database.Live<FeatureLineStyle>().Cast<AeccFeatureLineStyle>(), s => s.Name) { }
        public AeccFeatureLineStyle this[object index] => Find(index);
    }
}
