// Host stand-in: Autodesk.AutoCAD.Interop.IAcadApplication, part of the CAD host's COM automation; served by
// StandIn.ComApplication.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IAcadApplication
    {
        Autodesk.AECC.Interop.UiLand.IAeccApplication GetInterfaceObject(string progId);
        string Version { get; }
    }
}
