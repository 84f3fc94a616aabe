// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinCreationData, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial class AeccTinCreationData
    {
        public string BaseLayer { get; set; }
        public string Description { get; set; }
        public string Layer { get; set; }
        public string Name { get; set; }
        public string Style { get; set; }
    }
}
