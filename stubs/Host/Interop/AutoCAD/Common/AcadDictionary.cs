// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadDictionary, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadDictionary
    {
        Autodesk.AutoCAD.Interop.Common.AcadTableStyle AddObject(string keyname, string className);
    }
}
