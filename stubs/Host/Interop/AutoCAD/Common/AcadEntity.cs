// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadEntity, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadEntity : AcadObject
    {
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        void Highlight(bool mode);
        string Layer { get; set; }
        void Update();
    }
}
