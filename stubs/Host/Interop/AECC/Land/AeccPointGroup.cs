// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointGroup, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.PointGroup.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointGroup
    {
        string Name { get; set; }
        /// <summary>The numbers of the group's points, in ascending order.</summary>
        int[] Points();
        /// <summary>The group's query (IncludeNumbers, IncludeRawDescriptions, IncludeFullDescriptions).</summary>
        object QueryBuilder { get; }
        /// <summary>The style objects the group gives its points, Nothing for none.</summary>
        object PointLabelStyle { get; set; }
        object PointStyle { get; set; }
    }
}
