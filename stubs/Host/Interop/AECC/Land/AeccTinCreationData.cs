// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinCreationData, part of the civil add-on's COM automation: the
// properties of a new TIN surface (AeccSurfaces.AddTinSurface).
using System;

namespace Autodesk.AECC.Interop.Land
{
    [System.Runtime.InteropServices.Guid("E93200C2-0082-4186-8DF9-3D5372B7DC57")]
    public partial class AeccTinCreationData
    {
        public string BaseLayer { get; set; }
        public string Description { get; set; }
        public string Layer { get; set; }
        public string Name { get; set; }
        public string Style { get; set; }
    }
}
