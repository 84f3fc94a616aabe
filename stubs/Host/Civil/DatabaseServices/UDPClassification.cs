// Host stand-in: Autodesk.Civil.DatabaseServices.UDPClassification, part of the civil add-on: a named group of
// user-defined property definitions (the UDP objects it owns) for points or for parcels. The COM side
// (AeccUserDefinedPropertyClassification) is served by the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPClassification : DBObject, Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification
    {
        public string Name { get; set; } = "";
        /// <summary>Persisted: what the classification's properties belong to, "Point" or "Parcel".</summary>
        public string AppliesTo { get; set; } = "Point";
        public IEnumerable<UDP> UDPs => Database.OwnedBy(ObjectId).OfType<UDP>().ToList();
        Autodesk.AECC.Interop.Land.AeccUserDefinedProperties Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification.UserDefinedProperties => new StandIn.ComUDPs(UDPs);
        /// <summary>The classifications of a drawing for one kind of object.</summary>
        internal static List<UDPClassification> Of(Database db, string appliesTo) =>
            db.Live<UDPClassification>().Where(c => string.Equals(c.AppliesTo, appliesTo, StringComparison.OrdinalIgnoreCase)).ToList();
    }
}
