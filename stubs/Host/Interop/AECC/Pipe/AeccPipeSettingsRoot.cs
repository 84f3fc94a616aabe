// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot, part of the civil add-on's COM automation: the
// pipe document's settings; served by Autodesk.Civil.Settings.SettingsRoot.
namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeSettingsRoot
    {
        AeccPartLists PartLists { get; }
        object PipeSettings { get; }
    }
}
