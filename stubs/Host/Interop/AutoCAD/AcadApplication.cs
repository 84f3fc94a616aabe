// Host stand-in: Autodesk.AutoCAD.Interop.AcadApplication, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadApplication
    {
        Autodesk.AutoCAD.Interop.AcadDocument ActiveDocument { get; set; }
        object GetInterfaceObject(string aeccAppProgId);
        string Version { get; set; }
        void ZoomWindow(object corner1, object corner2);
    }
}
