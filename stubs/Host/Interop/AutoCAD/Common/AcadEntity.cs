// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadEntity, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadEntity
    {
        void GetBoundingBox(object boxmodelSize, object modelBox2);
        void GetXData(string arg0, object modelSize, object xData);
        string Handle { get; }
        void Highlight(bool mode);
        string ObjectName { get; set; }
        void SetXData(short[] xcode3, object xdata3);
        void Update();
    }
}
