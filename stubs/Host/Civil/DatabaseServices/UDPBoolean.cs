// Host stand-in: Autodesk.Civil.DatabaseServices.UDPBoolean, part of the civil add-on: a user-defined property of type bool.
using System;
using System.Globalization;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPBoolean : UDP
    {
        internal override object Parse(string text) => !string.IsNullOrEmpty(text) && (text.Equals("true", StringComparison.OrdinalIgnoreCase) || text == "1");
    }
}
