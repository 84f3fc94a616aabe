// Host stand-in: Autodesk.Civil.DatabaseServices.UDPDouble, part of the civil add-on: a user-defined property of type double.
using System;
using System.Globalization;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPDouble : UDP
    {
        internal override object Parse(string text) => string.IsNullOrEmpty(text) ? 0.0 : double.Parse(text, CultureInfo.InvariantCulture);
    }
}
