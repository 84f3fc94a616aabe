// Host stand-in: Autodesk.AECC.Interop.Land.AeccUserDefinedProperty, part of the civil add-on's COM automation;
// served by Autodesk.Civil.DatabaseServices.UDP.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccUserDefinedProperty
    {
        string Name { get; set; }
    }
}
