// Host stand-in: a point style of the civil add-on (marker and label display); the COM side (AeccPointStyle,
// IAeccPointStyle) is the same object.
using System;
using Autodesk.AECC.Interop.Land;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PointStyle : StyleBase, AeccPointStyle, IAeccPointStyle
    {
        public AeccMarkerDisplayType MarkerType { get; set; } = AeccMarkerDisplayType.aeccUseCustomMarker;
        public string MarkerSymbolName { get; set; } = "";
        public string MarkerLayer { get; set; } = "0";
        public int MarkerColor { get; set; } = 256;
        public string LabelLayer { get; set; } = "0";
        public int LabelColor { get; set; } = 256;
        public AeccDisplayStyle MarkerDisplayStyle2d => new DisplayStyle(this, true);
        public AeccDisplayStyle LabelDisplayStyle2d => new DisplayStyle(this, false);
        public void Delete() => Erase();

        /// <summary>The marker or label part of the style: its layer and colour.</summary>
        private sealed class DisplayStyle : AeccDisplayStyle
        {
            private readonly PointStyle s; private readonly bool marker;
            public DisplayStyle(PointStyle style, bool isMarker) { s = style; marker = isMarker; }
            public int Color { get => marker ? s.MarkerColor : s.LabelColor; set { if (marker) s.MarkerColor = value; else s.LabelColor = value; } }
            public string Layer { get => marker ? s.MarkerLayer : s.LabelLayer; set { if (marker) s.MarkerLayer = value ?? ""; else s.LabelLayer = value ?? ""; } }
        }
    }
}
