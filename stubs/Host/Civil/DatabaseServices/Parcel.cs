// Host stand-in: Autodesk.Civil.DatabaseServices.Parcel, part of the civil add-on: a parcel of a site (SiteId) with
// its user-defined property classification and values. The COM side (AeccParcel) is the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Parcel : Entity, Autodesk.AECC.Interop.Land.AeccParcel
    {
        public double Area { get; set; }
        public string Name { get; set; } = "";
        public ObjectId SiteId { get; set; }
        /// <summary>Persisted: the name of the user-defined property classification the parcel uses.</summary>
        public string UDPClassificationName { get; set; } = "Unclassified";
        /// <summary>Persisted: the user-defined property values, by property name, as text.</summary>
        [Persisted] internal Dictionary<string, string> UDPValues { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The value of a parcel property of the drawing, typed as its definition; an unknown name fails.</summary>
        public object GetUserDefinedPropertyValue(string name)
        {
            var udp = UDPClassification.Of(Database, "Parcel").SelectMany(c => c.UDPs).FirstOrDefault(u => string.Equals(u.Name, name, StringComparison.OrdinalIgnoreCase))
                ?? throw new ArgumentException("there is no parcel property " + name);
            return udp.ValueOf(UDPValues);
        }
        object Autodesk.AECC.Interop.Land.AeccParcel.GetUserDefinedPropertyValue(object name) => GetUserDefinedPropertyValue(Convert.ToString(name));
        string Autodesk.AECC.Interop.Land.AeccParcel.ObjectID => ObjectId.OldId.ToString();
        object Autodesk.AECC.Interop.Land.AeccParcel.AreaLabelStyle { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        void Autodesk.AECC.Interop.Land.AeccParcel.GetBoundingBox(object bdPT1, object bdPt2) => throw new NotImplementedException();
        object Autodesk.AECC.Interop.Land.AeccParcel.ParcelLoops => throw new NotImplementedException();
        Autodesk.AECC.Interop.Land.AeccParcelStatistics Autodesk.AECC.Interop.Land.AeccParcel.Statistics => throw new NotImplementedException();
        string Autodesk.AECC.Interop.Land.AeccParcel.StyleName => throw new NotImplementedException();
    }
}
