// Host stand-in: Autodesk.Civil.DatabaseServices.Site, part of the civil add-on: a named site; its parcels are the
// parcels whose SiteId names it. The COM side (AeccSite) is the same object.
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
        object Autodesk.AECC.Interop.Land.AeccSite.Parcels => new StandIn.ComParcels(Parcels());
        object Autodesk.AECC.Interop.Land.AeccSite.Alignments => throw new NotImplementedException();
        object Autodesk.AECC.Interop.Land.AeccSite.ParcelSegments => throw new NotImplementedException();
        object Autodesk.AECC.Interop.Land.AeccSite.FeatureLines => throw new NotImplementedException();
    }
}
