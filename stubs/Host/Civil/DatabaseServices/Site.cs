// Host stand-in: Autodesk.Civil.DatabaseServices.Site, part of the civil add-on: a named site; its parcels,
// parcel segments and feature lines are the objects whose SiteId names it. Its COM face is AeccSite.
using System;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbSite", "AECC_SITE")]
    public partial class Site : DBObject, AeccSite
    {
        public string Name { get; set; } = "";

        internal System.Collections.Generic.IEnumerable<T> Members<T>() where T : class, ISiteMember =>
            Database.AllObjects.Where(o => !o.IsErased).OfType<T>().Where(m => m.SiteId == ObjectId);
        public ObjectIdCollection GetParcelIds() => new ObjectIdCollection(Members<Parcel>().Select(p => p.ObjectId).ToArray());

        object AeccSite.Alignments => throw new NotImplementedException("the stand-in does not serve the alignments of a site");
        AeccLandFeatureLines AeccSite.FeatureLines => new StandIn.ComFeatureLines(this);
        AeccParcels AeccSite.Parcels => new StandIn.ComParcels(this);
        AeccParcelSegments AeccSite.ParcelSegments => new StandIn.ComParcelSegments(this);
    }

    /// <summary>Stand-in only: an object that belongs to a site.</summary>
    public interface ISiteMember
    {
        ObjectId SiteId { get; }
        ObjectId ObjectId { get; }
    }
}

namespace StandIn
{
    public partial class ComSites : ComCollection<AeccSite>, AeccSites
    {
        private readonly Database db;
        public ComSites(Database db) : base(() => db.AllObjects.Where(o => !o.IsErased).OfType<AeccSite>()) { this.db = db; }
        public AeccSite Add(string name)
        {
            if (Items.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("a site named " + name + " exists");
            var site = new Autodesk.Civil.DatabaseServices.Site { Name = name };
            db.AddObject(site, ObjectId.Null);
            return site;
        }
        AeccSite AeccSites.this[object index] => Item(index);
    }
}
