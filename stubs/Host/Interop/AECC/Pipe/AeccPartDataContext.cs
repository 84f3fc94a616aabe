// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartDataContext, part of the civil add-on's COM automation: the
// numbers of the part data contexts (the same numbers the stand-in's catalogue gives its fields).
namespace Autodesk.AECC.Interop.Pipe
{
    public enum AeccPartDataContext
    {
        aeccDescription = 208,
        aeccMaterial = 209,
        aeccPartFamilyId = 300,
        aeccDiameter = 401,
        aeccHeight = 402,
        aeccWidth = 403,
    }
}
