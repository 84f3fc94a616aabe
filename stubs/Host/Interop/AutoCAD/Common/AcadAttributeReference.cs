// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadAttributeReference, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadAttributeReference
    {
        double InsertionPoint(int i);
        string TagString { get; set; }
        string TextString { get; set; }
    }
}
