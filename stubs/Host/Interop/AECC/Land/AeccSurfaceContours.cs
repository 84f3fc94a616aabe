// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceContours, part of the civil add-on's COM automation:
// the contour data of a TIN surface.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceContours : System.Collections.IEnumerable
    {
        double Count { get; }
        object this[long i] { get; }
        /// <summary>Adds contour data from an array of contour entities; their vertices become surface points.</summary>
        object Add(object entities, string name, int weedingDistance, int weedingAngle, int supplementDistance, int midOrdinateDistance);
    }
}
