// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructureProfileLabel, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructureProfileLabel
    {
        void GetBoundingBox(object ptX, object ptY);
        string Layer { get; set; }
        void Move(double[] arr_label, double[] arr_summpipesDest);
    }
}
