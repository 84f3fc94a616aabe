// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet, part of the civil add-on's COM automation;
// served by Autodesk.Civil.DatabaseServices.PointDescriptionKeySet.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointDescriptionKeySet
    {
        string Name { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointDescriptionKey Add(string code);
        Autodesk.AECC.Interop.Land.AeccPointDescriptionKey this[string code] { get; }
    }
}
