// Host stand-in: Autodesk.Civil.DatabaseServices.UDPBoolean, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPBoolean : UDP
    {
    }
}
