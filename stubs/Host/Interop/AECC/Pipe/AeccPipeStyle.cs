// Host stand-in: the pipe and structure styles of the civil add-on's COM automation (AeccPipeStyle(s),
// AeccStructureStyle(s)); served by Autodesk.Civil.DatabaseServices.Styles.PipeStyle and StructureStyle.
using System.Collections;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeStyle
    {
        void Delete();
        string Name { get; set; }
    }

    public partial interface AeccPipeStyles : IEnumerable
    {
        double Count { get; }
        AeccPipeStyle Item(object i);
    }

    public partial interface AeccStructureStyle
    {
        void Delete();
        string Name { get; set; }
    }

    public partial interface AeccStructureStyles : IEnumerable
    {
        double Count { get; }
        AeccStructureStyle Item(object i);
    }
}
