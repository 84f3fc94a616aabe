// Host stand-in: Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccUserDefinedPropertyClassification
    {
        object Name { get; set; }
        Autodesk.AECC.Interop.Land.AeccUserDefinedProperty UserDefinedProperties(int i);
    }
}
