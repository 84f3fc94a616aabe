// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointDescriptionKey, part of the civil add-on's COM automation; served by Autodesk.Civil.DatabaseServices.PointDescriptionKey.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointDescriptionKey
    {
        string Format { get; set; }
        string Layer { get; set; }
        bool OverrideLayer { get; set; }
        bool OverridePointStyle { get; set; }
        bool OverrideScaleParameter { get; set; }
        string PointLabelStyle { get; set; }
        Autodesk.AECC.Interop.Land.IAeccPointStyle PointStyle { get; set; }
    }
}
