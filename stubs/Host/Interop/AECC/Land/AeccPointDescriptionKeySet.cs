// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointDescriptionKeySet
    {
        Autodesk.AECC.Interop.Land.AeccPointDescriptionKey Add(string tKey);
        Autodesk.AECC.Interop.Land.AeccPointDescriptionKey this[string tKey] { get; }
    }
}
