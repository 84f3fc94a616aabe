// Host stand-in: Autodesk.Civil.DatabaseServices.UDPInteger, part of the civil add-on: a user-defined property of type int.
using System;
using System.Globalization;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPInteger : UDP
    {
        internal override object Parse(string text) => string.IsNullOrEmpty(text) ? 0 : int.Parse(text, CultureInfo.InvariantCulture);
    }
}
