// Host stand-in: Autodesk.AutoCAD.DatabaseServices.AnnotativeStates, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum AnnotativeStates
    {
        False,
    }
}
