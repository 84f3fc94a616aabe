// Host stand-in: Autodesk.Civil.DatabaseServices.ProfilePVI, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfilePVI
    {
        public double Elevation { get; set; }
        public double Station { get; set; }
        public object VerticalCurve { get; set; }
    }
}
