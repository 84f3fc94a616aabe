// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData, part of the civil add-on's COM automation:
// the properties of a new TIN volume surface (AeccSurfaces.AddTinVolumeSurface).
using System;

namespace Autodesk.AECC.Interop.Land
{
    [System.Runtime.InteropServices.Guid("E93200C3-0082-4186-8DF9-3D5372B7DC57")]
    public partial class AeccTinVolumeCreationData
    {
        public string BaseLayer { get; set; }
        public AeccSurface BaseSurface { get; set; }
        public AeccSurface ComparisonSurface { get; set; }
        public string Description { get; set; }
        public string Layer { get; set; }
        public string Name { get; set; }
        public string Style { get; set; }
    }
}
