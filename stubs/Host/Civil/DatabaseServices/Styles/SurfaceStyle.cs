// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle, part of the civil add-on: a surface style
// and the components it shows in plan. The COM side (AeccSurfaceStyle) is the same object.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    [RXName("AeccDbSurfaceStyle", "AECC_SURFACE_STYLE")]
    public partial class SurfaceStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccSurfaceStyle
    {
        /// <summary>The components shown in plan (none unless listed).</summary>
        public List<SurfaceDisplayStyleType> PlanVisible { get; set; } = new List<SurfaceDisplayStyleType>();
        public DisplayStyle GetDisplayStylePlan(SurfaceDisplayStyleType type) => new DisplayStyle(this, type);
        public void Delete() => Erase();

        public sealed class DisplayStyle
        {
            private readonly SurfaceStyle s; private readonly SurfaceDisplayStyleType t;
            internal DisplayStyle(SurfaceStyle style, SurfaceDisplayStyleType type) { s = style; t = type; }
            public bool Visible
            {
                get => s.PlanVisible.Contains(t);
                set { s.PlanVisible.Remove(t); if (value) s.PlanVisible.Add(t); }
            }
        }
    }
}
