// Host stand-in: Autodesk.AutoCAD.Runtime.ProgressMeter, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    public partial class ProgressMeter
    {
    }
}
