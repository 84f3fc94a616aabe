/*
 * Extends the base database interface with read-only access to three pipe collections: pipe
 * styles, structure styles and pipe networks. Each is fetched as a COM interface through its
 * dispatch id.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AECC.Interop.Land;

namespace Autodesk.AECC.Interop.Pipe;

[Guid("E9360032-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccPipeDatabase : IAeccDatabase
{
	[DispId(1000)]
	AeccPipeStyles PipeStyles
	{
		[DispId(1000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(1001)]
	AeccStructureStyles StructureStyles
	{
		[DispId(1001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(1002)]
	AeccPipeNetworks PipeNetworks
	{
		[DispId(1002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}
}
