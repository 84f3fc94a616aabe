// Host stand-in: Autodesk.Civil.DatabaseServices.UDP, part of the civil add-on: a user-defined property
// definition, owned by its classification (UDPClassification). The COM side (AeccUserDefinedProperty) is
// served by the same object. Objects keep their values by property name (CogoPoint.UDPValues, Parcel.UDPValues).
using System;
using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [OwnedBy(typeof(UDPClassification))]
    public abstract partial class UDP : DBObject, Autodesk.AECC.Interop.Land.AeccUserDefinedProperty
    {
        public string Name { get; set; } = "";
        /// <summary>Persisted: the value of an object that has none of its own.</summary>
        public string DefaultValue { get; set; } = "";
        /// <summary>The text form of a value turned into the property's type.</summary>
        internal abstract object Parse(string text);
        internal object ValueOf(System.Collections.Generic.Dictionary<string, string> values) =>
            Parse(values != null && values.TryGetValue(Name, out var s) ? s : DefaultValue);
    }
}
