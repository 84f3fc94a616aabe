/*
 * Defines pipe network domains as COM enum values 0 through 3, with undefined first.
 */
using System.Runtime.InteropServices;

namespace Autodesk.AECC.Interop.Pipe;

[Guid("E9360079-0087-4186-8DF9-3D5372B7DC57")]
public enum AeccPipeNetworkDomain
{
	aeccUndefinedDomain,
	aeccDomPipe,
	aeccDomStructure,
	aeccDomWire
}
