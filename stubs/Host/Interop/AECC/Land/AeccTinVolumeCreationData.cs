// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial class AeccTinVolumeCreationData
    {
        public string BaseLayer { get; set; }
        public object BaseSurface { get; set; }
        public object ComparisonSurface { get; set; }
        public string Description { get; set; }
        public string Layer { get; set; }
        public string Name { get; set; }
        public object Style { get; set; }
    }
}
