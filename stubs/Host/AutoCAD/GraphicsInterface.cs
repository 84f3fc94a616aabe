// Host stand-in: Autodesk.AutoCAD.GraphicsInterface (Drawable, ViewportDraw, Geometry), part of the CAD host: the
// transient graphics a point monitor draws at the cursor. Nothing is rendered; a drawn text is printed.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.GraphicsInterface
{
    /// <summary>Whatever can be drawn: every database object.</summary>
    public abstract class Drawable : RXObject { }

    public class ViewportDraw
    {
        internal ViewportDraw() { }
        public ViewportGeometry Geometry { get; } = new ViewportGeometry();
    }

    public class Geometry
    {
        internal Geometry() { }
        public bool Draw(Drawable value)
        {
            StandIn.CommandLine.Write("(drawn at the cursor: " + (value is MText m ? m.Text : value.GetType().Name) + ")\n");
            return true;
        }
    }

    public class ViewportGeometry : Geometry
    {
        internal ViewportGeometry() { }
    }
}
