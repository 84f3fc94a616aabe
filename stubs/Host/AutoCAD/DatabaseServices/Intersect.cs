// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Intersect, part of the CAD host: which of two curves an
// intersection may extend.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum Intersect
    {
        OnBothOperands,
        ExtendThis,
        ExtendArgument,
        ExtendBoth,
    }
}
