// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadDictionaries, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadDictionaries
    {
        Autodesk.AutoCAD.Interop.Common.AcadDictionary this[string name] { get; }
    }
}
