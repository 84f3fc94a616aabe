/*
 * Defines structure bounding shapes, numbered implicitly from 0 (undefined) to 3 in declaration
 * order.
 */
using System.Runtime.InteropServices;

namespace Autodesk.AECC.Interop.Pipe;

[Guid("E9360087-0087-4186-8DF9-3D5372B7DC57")]
public enum AeccStructureBoundingShape
{
	aeccStructureBoundingShapeUndefined,
	aeccStructureBoundingShapeCylinder,
	aeccStructureBoundingShapeBox,
	aeccStructureBoundingShapeSphere
}
