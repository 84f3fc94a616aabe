/*
 * Lists pipe flow direction choices for COM calls, numbered implicitly 0 to 2 in declaration
 * order.
 */
using System.Runtime.InteropServices;

namespace Autodesk.AECC.Interop.Pipe;

[Guid("E936008A-0087-4186-8DF9-3D5372B7DC57")]
public enum AeccPipeFlowDirection
{
	aeccPipeFlowDirectionBidirectional,
	aeccPipeFlowDirectionStartToEnd,
	aeccPipeFlowDirectionEndToStart
}
