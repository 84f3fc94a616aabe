/*
 * Defines two sump control modes: depth is 0 and elevation is 1.
 */
using System.Runtime.InteropServices;

namespace Autodesk.AECC.Interop.Pipe;

[Guid("E9360093-0087-4186-8DF9-3D5372B7DC57")]
public enum AeccStructureControlSumpBy
{
	aeccDepth,
	aeccElevation
}
