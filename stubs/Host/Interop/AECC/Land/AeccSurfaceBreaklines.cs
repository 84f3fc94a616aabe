// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceBreaklines, part of the civil add-on's COM automation:
// the breaklines of a TIN surface.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceBreaklines : System.Collections.IEnumerable
    {
        /// <summary>Adds one breakline from an entity or an array of entities (lines, polylines, 3D polylines).</summary>
        object AddStandardBreakline(object entities, string name, double midOrdinateDistance = 1.0);
        double Count { get; }
        object this[long i] { get; }
        void Remove(int index);
    }
}
