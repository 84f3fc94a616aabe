// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelSegments, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelSegments : System.Collections.IEnumerable
    {
        AeccParcelSegment AddCurve(double startX, double startY, double bulge, double endX, double endY);
        /// <summary>A segment of the entity's geometry; the entity is erased when asked.</summary>
        AeccParcelSegment AddFromEntity(Autodesk.AutoCAD.Interop.Common.AcadEntity entity, bool eraseEntity);
        AeccParcelSegment AddLine(double startX, double startY, double endX, double endY);
        int Count { get; }
        AeccParcelSegment this[object index] { get; }
        void Remove(AeccParcelSegment segment);
    }
}
