// Host stand-in: Autodesk.AutoCAD.DatabaseServices.LayerViewportProperties, part of the CAD host: a layer's
// overrides in one viewport, kept (and saved) with the layer by the viewport's handle.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class LayerViewportProperties
    {
        private readonly LayerTableRecord layer;
        private readonly string key;
        internal LayerViewportProperties(LayerTableRecord layerRecord, ObjectId viewportId) { layer = layerRecord; key = viewportId.Handle.ToString(); }
        /// <summary>The layer's colour in this viewport: the override, else the layer's own.</summary>
        public Autodesk.AutoCAD.Colors.Color Color
        {
            get => layer.ViewportColors.TryGetValue(key, out var c) ? c : layer.Color;
            set => layer.ViewportColors[key] = value;
        }
    }

    public partial class LayerTableRecord
    {
        /// <summary>Stand-in only (saved): colour overrides by viewport handle.</summary>
        [Persisted] internal System.Collections.Generic.Dictionary<string, Autodesk.AutoCAD.Colors.Color> ViewportColors { get; set; } = new System.Collections.Generic.Dictionary<string, Autodesk.AutoCAD.Colors.Color>(StringComparer.OrdinalIgnoreCase);
        public LayerViewportProperties GetViewportOverrides(ObjectId locationTableRecordId)
        {
            if (!IsWriteEnabled) throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotOpenForWrite);
            return new LayerViewportProperties(this, locationTableRecordId);
        }
    }
}
