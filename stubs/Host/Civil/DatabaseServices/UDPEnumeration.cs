// Host stand-in: Autodesk.Civil.DatabaseServices.UDPEnumeration, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPEnumeration : UDP
    {
    }
}
