// Host stand-in: Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification, part of the civil add-on's COM
// automation; served by Autodesk.Civil.DatabaseServices.UDPClassification.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccUserDefinedPropertyClassification
    {
        string Name { get; set; }
        AeccUserDefinedProperties UserDefinedProperties { get; }
    }

    /// <summary>The properties of a classification, by position.</summary>
    public partial interface AeccUserDefinedProperties : System.Collections.IEnumerable
    {
        int Count { get; }
        AeccUserDefinedProperty this[int index] { get; }
    }

    /// <summary>The classifications of a drawing, by position.</summary>
    public partial interface AeccUserDefinedPropertyClassifications : System.Collections.IEnumerable
    {
        int Count { get; }
        AeccUserDefinedPropertyClassification this[int index] { get; }
    }
}
