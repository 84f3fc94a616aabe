/*
 * Wraps a COM collection of profile PVIs. A PVI can be reached by integer index through Item or by
 * a station and elevation pair through ItemAt, and Remove and RemoveAt follow the same two ways of
 * naming one. Enumeration uses the standard COM new-enum dispatch id.
 */
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace Autodesk.AECC.Interop.Land;

[Guid("E93202C2-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
[DefaultMember("Item")]
public partial interface IAeccProfilePVIs : IEnumerable
{
	int Count
	{
		[DispId(10049502)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.I4)]
		get;
	}

	[DispId(0)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	AeccProfilePVI Item([In] int PVIindex);

	[DispId(10049503)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	AeccProfilePVI ItemAt([In] double Station, [In] double Elevation);

	/// <summary>
	/// Dispatch id -4 is the standard COM new-enum id. The custom marshaler turns the returned
	/// IEnumVARIANT into a .NET IEnumerator so that foreach works on the collection.
	/// </summary>
	[DispId(-4)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
	new IEnumerator GetEnumerator();

	/// <summary>
	/// Param1 and Param2 are optional VARIANTs; when a caller leaves them out, they are sent to the
	/// COM side as missing values.
	/// </summary>
	[DispId(10049504)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	AeccProfilePVI Add([In] double Station, [In] double Elevation, [In] AeccProfilePVICurveType CurveType, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Param1, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Param2);

	[DispId(10049506)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	void Remove([In][MarshalAs(UnmanagedType.Struct)] object pvi);

	[DispId(10049505)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	void RemoveAt([In] double Station, [In] double Elevation);
}
