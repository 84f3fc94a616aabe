// Host stand-in: Autodesk.Civil.DatabaseServices.ParcelAreaLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ParcelAreaLabel : Label
    {
    }
}
