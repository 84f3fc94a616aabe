// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadBlockReference, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadBlockReference : AcadEntity
    {
        /// <summary>The attribute references, as an array of AcadAttributeReference.</summary>
        object GetAttributes();
        /// <summary>The insertion point as x, y, z.</summary>
        object InsertionPoint { get; set; }
        string Name { get; }
        double Rotation { get; set; }
    }
}
