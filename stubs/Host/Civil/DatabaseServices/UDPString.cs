// Host stand-in: Autodesk.Civil.DatabaseServices.UDPString, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPString : UDP
    {
    }
}
