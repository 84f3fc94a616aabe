// Host stand-in: Autodesk.AutoCAD.Internal.Utils, part of the CAD host: screen helpers. The stand-in has no
// drawing window, so flushing graphics and moving the focus to it change nothing.
namespace Autodesk.AutoCAD.Internal
{
    public static partial class Utils
    {
        public static void FlushGraphics() { }
        public static void SetFocusToDwgView() { }
    }
}
