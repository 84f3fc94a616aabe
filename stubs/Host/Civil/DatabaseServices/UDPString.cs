// Host stand-in: Autodesk.Civil.DatabaseServices.UDPString, part of the civil add-on: a user-defined property of type string.
using System;
using System.Globalization;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPString : UDP
    {
        internal override object Parse(string text) => text ?? "";
    }
}
