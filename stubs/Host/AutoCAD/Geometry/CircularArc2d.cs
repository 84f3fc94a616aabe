// Host stand-in: Autodesk.AutoCAD.Geometry.CircularArc2d is disposable, as the host's geometry objects are.
namespace Autodesk.AutoCAD.Geometry
{
    public partial class CircularArc2d : System.IDisposable
    {
        public void Dispose() { }
    }
}
