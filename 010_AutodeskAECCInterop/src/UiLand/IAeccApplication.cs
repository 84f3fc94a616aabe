/*
 * Extends the base application interface with the hosting AutoCAD application, a readable and
 * writable active document, and an Init call that takes an AutoCAD application object.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AEC.Interop.UIBase;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AECC.Interop.UiLand;

[Guid("E9330002-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccApplication : IAecBaseApplication
{
	[DispId(4)]
	IAcadApplication Application
	{
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	/// <summary>
	/// The setter passes the document across as an interface pointer, so changing the active
	/// document goes through the COM object.
	/// </summary>
	[DispId(5)]
	AcadDocument ActiveDocument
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

	[DispId(196608)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	void Init([In][MarshalAs(UnmanagedType.Interface)] IAcadApplication AcadApplicationObject);
}
