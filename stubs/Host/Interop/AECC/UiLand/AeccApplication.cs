// Host stand-in: Autodesk.AECC.Interop.UiLand.AeccApplication, part of the civil add-on's COM automation; served
// by StandIn.ComAeccApplication.
using System;

namespace Autodesk.AECC.Interop.UiLand
{
    public partial interface AeccApplication : IAeccApplication
    {
    }
}
