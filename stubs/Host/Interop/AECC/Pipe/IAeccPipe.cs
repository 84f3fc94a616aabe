// Host stand-in: Autodesk.AECC.Interop.Pipe.IAeccPipe, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Pipe.
namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface IAeccPipe
    {
        string Handle { get; }
        string Name { get; set; }
    }
}
