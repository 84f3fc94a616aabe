// Host stand-in: Autodesk.Civil.DatabaseServices.UDPDouble, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPDouble : UDP
    {
    }
}
