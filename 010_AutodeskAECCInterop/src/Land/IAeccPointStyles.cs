/*
 * Wraps a COM collection of point styles for .NET callers; the runtime forwards each member, by
 * its dispatch id, to the underlying COM object.
 */
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace Autodesk.AECC.Interop.Land;

[Guid("E93202BC-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccPointStyles : IEnumerable
{
	int Count
	{
		[DispId(10002501)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.I4)]
		get;
	}

	/// <summary>
	/// This is the default member (dispatch id 0). The index is marshalled as a VARIANT, so the COM
	/// side decides which index types it accepts.
	/// </summary>
	[DispId(0)]
	AeccPointStyle this[[In][MarshalAs(UnmanagedType.Struct)] object Index]
	{
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(-4)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
	new IEnumerator GetEnumerator();

	[DispId(10002502)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	AeccPointStyle Add([In][MarshalAs(UnmanagedType.BStr)] string Name);
}
