// Host stand-in: Autodesk.AutoCAD.DatabaseServices.LayerViewportProperties, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class LayerViewportProperties
    {
        public Autodesk.AutoCAD.Colors.Color Color { get; set; }
    }
}
