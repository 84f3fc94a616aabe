// Host stand-in: Autodesk.Civil.DatabaseServices.UDPEnumeration, part of the civil add-on: a user-defined property of type string.
using System;
using System.Globalization;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPEnumeration : UDP
    {
        internal override object Parse(string text) => text ?? "";
    }
}
