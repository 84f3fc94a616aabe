// Host stand-in: Autodesk.AutoCAD.DatabaseServices.XrefStatus, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum XrefStatus
    {
        NotAnXref = 0,
        Resolved = 1,
        FileNotFound = 3,
    }
}
