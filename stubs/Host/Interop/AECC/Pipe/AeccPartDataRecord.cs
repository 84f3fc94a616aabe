// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartDataRecord, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartDataRecord
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartDataField FindByContext(string context);
        Autodesk.AECC.Interop.Pipe.AeccPartDataField this[object i] { get; }
        void Append(string udpDescription, double count);
        Autodesk.AECC.Interop.Pipe.AeccPartDataField Find(string arg0);
    }
}
