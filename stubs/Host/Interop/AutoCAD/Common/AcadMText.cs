// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadMText, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadMText
    {
        void Delete();
        double InsertionPoint(int i);
        object TextString { get; set; }
    }
}
