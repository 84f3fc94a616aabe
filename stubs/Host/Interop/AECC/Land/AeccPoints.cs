// Host stand-in: Autodesk.AECC.Interop.Land.AeccPoints, part of the civil add-on's COM automation; the points of a drawing (StandIn.ComPoints).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPoints : System.Collections.IEnumerable
    {
        /// <summary>Adds a point at x, y (the z is not used) with the next free point number.</summary>
        Autodesk.AECC.Interop.Land.AeccPoint Add(double[] coord);
        int Count { get; }
        /// <summary>The point with a number; Nothing when no point has it.</summary>
        Autodesk.AECC.Interop.Land.AeccPoint Find(int number);
        Autodesk.AECC.Interop.Land.AeccPoint this[object index] { get; }
    }
}
