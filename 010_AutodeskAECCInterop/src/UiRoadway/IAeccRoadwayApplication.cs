/*
 * Restates the inherited ActiveDocument property with new under the same dispatch id 5, giving the
 * roadway application interface its own declaration of the getter and setter.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AECC.Interop.UiRoadway;

[Guid("E9350002-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccRoadwayApplication : IAeccApplication
{
	[DispId(5)]
	new AcadDocument ActiveDocument
	{
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}
}
