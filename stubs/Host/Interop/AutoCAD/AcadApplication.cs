// Host stand-in: Autodesk.AutoCAD.Interop.AcadApplication, part of the CAD host's COM automation; served by
// StandIn.ComApplication.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadApplication
    {
        Autodesk.AutoCAD.Interop.AcadDocument ActiveDocument { get; set; }
        /// <summary>The automation object of an add-on by its ProgID (the civil add-on's land application).</summary>
        object GetInterfaceObject(string progId);
        string Version { get; }
        void ZoomWindow(object corner1, object corner2);
    }
}
