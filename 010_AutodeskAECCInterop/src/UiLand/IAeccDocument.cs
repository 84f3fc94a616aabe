/*
 * Extends the base document interface with the land-level entry points of a drawing. It gives
 * access to collections for surfaces, points, point groups, sites and siteless alignments, to
 * their style and label-style collections, and to the settings root. It also offers AutoCAD-level
 * helpers for selection sets, the file path and system variables. Every member is either a
 * read-only getter or a method, and the runtime resolves each one through its dispatch id.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AEC.Interop.UIBase;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AECC.Interop.UiLand;

[Guid("E9330004-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccDocument : IAecBaseDocument
{
	/// <summary>
	/// Takes the same 64-bit type that IAeccProfileView.ObjectID returns. The result is marshalled
	/// as IDispatch, so callers must cast it to the interface they expect.
	/// </summary>
	[DispId(19)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.IDispatch)]
	object ObjectIdToObject([In] long ObjectID);

	[DispId(32)]
	AcadSelectionSets SelectionSets
	{
		[DispId(32)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(36)]
	string Path
	{
		[DispId(36)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		get;
	}

	/// <summary>
	/// Returns the named variable as a VARIANT, so its .NET type depends on the variable and must
	/// be checked before casting.
	/// </summary>
	[DispId(51)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object GetVariable([In][MarshalAs(UnmanagedType.BStr)] string Name);

	/// <summary>
	/// The collection getters from here on use dispatch ids in the 30000000 range, unlike the lower
	/// AutoCAD-level ids above.
	/// </summary>
	[DispId(30000021)]
	AeccSurfaceStyles SurfaceStyles
	{
		[DispId(30000021)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000024)]
	AeccProfileViewStyles ProfileViewStyles
	{
		[DispId(30000024)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000029)]
	AeccLabelStyles PointLabelStyles
	{
		[DispId(30000029)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000043)]
	AeccPointStyles PointStyles
	{
		[DispId(30000043)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000049)]
	AeccPoints Points
	{
		[DispId(30000049)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000050)]
	AeccPointDescriptionKeySets PointDescriptionKeySets
	{
		[DispId(30000050)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000051)]
	AeccPointGroups PointGroups
	{
		[DispId(30000051)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000053)]
	AeccSurfaces Surfaces
	{
		[DispId(30000053)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000059)]
	AeccSites Sites
	{
		[DispId(30000059)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	/// <summary>
	/// IAeccPipeDocument redeclares this property with new under the same dispatch id 30000062.
	/// </summary>
	[DispId(30000062)]
	AeccSettingsRoot Settings
	{
		[DispId(30000062)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000067)]
	AeccAlignmentLabelStyleSets AlignmentLabelStyleSets
	{
		[DispId(30000067)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(30000076)]
	AeccAlignmentsSiteless AlignmentsSiteless
	{
		[DispId(30000076)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}
}
