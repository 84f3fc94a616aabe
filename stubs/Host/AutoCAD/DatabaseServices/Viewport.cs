// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Viewport, part of the CAD host: a viewport of a layout
// (an entity of paper space; number 1 is paper space itself, the others look into model space).
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AcDbViewport", "VIEWPORT")]
    public partial class Viewport : Entity
    {
        /// <summary>The viewport's number (the CVPORT value that makes it current).</summary>
        public int Number { get; set; }
    }
}
