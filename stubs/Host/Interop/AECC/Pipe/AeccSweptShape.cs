// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccSweptShape, part of the civil add-on's COM automation: the
// cross-section of a pipe (the code compares it with 3 for box sections).
namespace Autodesk.AECC.Interop.Pipe
{
    public enum AeccSweptShape
    {
        eShapeCircular = 1,
        eShapeBox = 3,
        aeccBox = eShapeBox,
    }
}
