/*
 * Extends the graph interface with what a profile view adds: its identity and extents, its name,
 * its vertical scale and elevation range, its owning alignment and style, and a mapping from
 * station and elevation to drawing coordinates. The runtime implements each accessor by calling
 * the COM object through the dispatch id written on it.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Autodesk.AECC.Interop.Land;

[Guid("E93202CA-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccProfileView : IAeccGraph
{
	/// <summary>
	/// Marshalled as a 64-bit integer, the same width as the long id that
	/// IAeccDocument.ObjectIdToObject accepts.
	/// </summary>
	[DispId(1029)]
	long ObjectID
	{
		[DispId(1029)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.I8)]
		get;
	}

	/// <summary>
	/// Both corners come back as VARIANTs typed as object, so callers must cast or inspect them
	/// before reading coordinates.
	/// </summary>
	[DispId(1297)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	void GetBoundingBox([MarshalAs(UnmanagedType.Struct)] out object MinPoint, [MarshalAs(UnmanagedType.Struct)] out object MaxPoint);

	[DispId(10000051)]
	string Name
	{
		[DispId(10000051)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		get;
		[DispId(10000051)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(10005054)]
	double VerticalScale
	{
		[DispId(10005054)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.R8)]
		get;
		[DispId(10005054)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[param: In]
		[param: MarshalAs(UnmanagedType.R8)]
		set;
	}

	[DispId(10006212)]
	AeccAlignment Parent
	{
		[DispId(10006212)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	/// <summary>
	/// Style is declared as a pair of methods sharing dispatch id 10006201, and new hides the
	/// inherited member. As a result, the getter returns AeccProfileViewStyle while the setter
	/// accepts any VARIANT.
	/// </summary>
	[DispId(10006201)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	new void set_Style([In][MarshalAs(UnmanagedType.Struct)] object pVal);

	[DispId(10006201)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	new AeccProfileViewStyle get_Style();

	[DispId(10006202)]
	double StationStart
	{
		[DispId(10006202)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.R8)]
		get;
		[DispId(10006202)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[param: In]
		[param: MarshalAs(UnmanagedType.R8)]
		set;
	}

	[DispId(10006205)]
	double ElevationMin
	{
		[DispId(10006205)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.R8)]
		get;
		[DispId(10006205)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[param: In]
		[param: MarshalAs(UnmanagedType.R8)]
		set;
	}

	[DispId(10006206)]
	double ElevationMax
	{
		[DispId(10006206)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.R8)]
		get;
		[DispId(10006206)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[param: In]
		[param: MarshalAs(UnmanagedType.R8)]
		set;
	}

	/// <summary>
	/// The drawing position comes back through pX and pY. pInBounds is an optional out VARIANT
	/// whose content the COM side sets.
	/// </summary>
	[DispId(10006210)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	void FindXYAtStationAndElevation([In] double Station, [In] double Elevation, out double pX, out double pY, [Optional][MarshalAs(UnmanagedType.Struct)] out object pInBounds);
}
