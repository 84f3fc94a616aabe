// Host stand-in: Autodesk.AECC.Interop.UiLand.AeccDocument, part of the civil add-on's COM automation; served by
// StandIn.ComDocument. Its collections are those of IAeccDocument.
using System;

namespace Autodesk.AECC.Interop.UiLand
{
    public partial interface AeccDocument : IAeccDocument
    {
        /// <summary>The civil add-on's database of the drawing (AeccDatabase).</summary>
        object Database { get; }
    }
}
