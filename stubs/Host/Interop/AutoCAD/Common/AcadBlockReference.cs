// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadBlockReference, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadBlockReference
    {
        void Delete();
        object GetAttributes();
        string Handle { get; set; }
        object InsertionPoint { get; set; }
        string Layer { get; set; }
        string Name { get; set; }
        string EffectiveName { get; }
        double Rotation { get; set; }
        void Update();
    }
}
