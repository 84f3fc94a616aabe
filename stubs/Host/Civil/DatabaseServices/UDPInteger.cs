// Host stand-in: Autodesk.Civil.DatabaseServices.UDPInteger, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPInteger : UDP
    {
    }
}
