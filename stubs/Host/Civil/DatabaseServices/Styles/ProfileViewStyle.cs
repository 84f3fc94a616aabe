// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.ProfileViewStyle, part of the civil add-on: the style of a
// profile view; its graph runs left to right or right to left (Direction). The COM AeccProfileViewStyle is the same object.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class ProfileViewStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccProfileViewStyle
    {
        /// <summary>Stand-in only: the direction of the graph.</summary>
        public GraphDirectionType Direction { get; set; }
        /// <summary>The graph part of the style (Direction).</summary>
        public object GraphStyle => new GraphStyleValues(this);

        public sealed class GraphStyleValues
        {
            private readonly ProfileViewStyle s;
            internal GraphStyleValues(ProfileViewStyle style) { s = style; }
            public GraphDirectionType Direction { get => s.Direction; set => s.Direction = value; }
        }
    }
}
