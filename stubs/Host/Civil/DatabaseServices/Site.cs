// Host stand-in: Autodesk.Civil.DatabaseServices.Site, part of the civil add-on: a named site; its parcels, parcel
// segments and feature lines are the objects whose SiteId names it. The COM side (AeccSite) is the same object.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Site : Autodesk.AutoCAD.DatabaseServices.DBObject, Autodesk.AECC.Interop.Land.AeccSite
    {
        public string Name { get; set; } = "";
        public ObjectIdCollection GetParcelIds() => new ObjectIdCollection(Parcels().Select(p => p.ObjectId).ToArray());
        internal Parcel[] Parcels() => Database.Live<Parcel>().Where(p => p.SiteId == ObjectId).ToArray();
        /// <summary>The objects of a kind that belong to this site.</summary>
        internal T[] Members<T>() where T : DBObject, ISiteMember => Database.Live<T>().Where(m => m.SiteId == ObjectId).ToArray();
        object Autodesk.AECC.Interop.Land.AeccSite.Parcels => new StandIn.ComParcels(Parcels());
        object Autodesk.AECC.Interop.Land.AeccSite.Alignments => new StandIn.ComAlignments(Database.Live<Alignment>().Where(a => a.SiteId == ObjectId), Database, ObjectId);
        /// <summary>The parcel segments (AeccParcelSegments): they add segments from lines, curves and entities.</summary>
        object Autodesk.AECC.Interop.Land.AeccSite.ParcelSegments => new StandIn.ComParcelSegments(this);
        /// <summary>The feature lines (AeccLandFeatureLines): they add feature lines from polylines.</summary>
        object Autodesk.AECC.Interop.Land.AeccSite.FeatureLines => new StandIn.ComFeatureLines(this);
    }

    /// <summary>Stand-in only: an object that belongs to a site.</summary>
    public interface ISiteMember
    {
        ObjectId SiteId { get; }
    }
}
