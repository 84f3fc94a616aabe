// Host stand-in: Autodesk.Civil.DatabaseServices.CatchmentLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CatchmentLabel : Label
    {
    }
}
