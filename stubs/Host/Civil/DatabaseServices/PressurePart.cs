// Host stand-in: what the pressure network parts of the civil add-on share (Autodesk.Civil.DatabaseServices): their
// network, name, description, part description and material, and their style by name.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    public abstract partial class PressurePart : Entity
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public ObjectId NetworkId { get; set; }
        /// <summary>The description of the part's size in the parts list.</summary>
        public string PartDescription { get; set; } = "";
        public string Material { get; set; } = "";
        public string NetworkName => (NetworkId.Target as PressurePipeNetwork)?.Name ?? "";
        public string StyleName => (StyleId.Target as Styles.StyleBase)?.Name ?? "";
    }
}
