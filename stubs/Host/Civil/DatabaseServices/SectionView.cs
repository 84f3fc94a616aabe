// Host stand-in: Autodesk.Civil.DatabaseServices.SectionView, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class SectionView : Entity
    {
        public double ElevationMax { get; set; }
        public double ElevationMin { get; set; }
        public bool IsElevationRangeAutomatic { get; set; }
        public bool IsOffsetRangeAutomatic { get; set; }
        public double OffsetLeft { get; set; }
        public double OffsetRight { get; set; }
    }
}
