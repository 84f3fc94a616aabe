// Host stand-in: Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument, part of the civil add-on's COM automation;
// served by StandIn.ComDocument.
using System;

namespace Autodesk.AECC.Interop.UiRoadway
{
    public partial interface AeccRoadwayDocument
    {
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Roadway.AeccCorridor> Corridors { get; }
    }
}
