/*
 * Extends the land document interface for pipe drawings. It restates Settings under its inherited
 * dispatch id and adds a pipe network collection under dispatch id 40000002.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AECC.Interop.UiLand;

namespace Autodesk.AECC.Interop.UiPipe;

[Guid("E9370004-0087-4186-8DF9-3D5372B7DC57")]
[ComImport]
public partial interface IAeccPipeDocument : IAeccDocument
{
	[DispId(30000062)]
	new AeccSettingsRoot Settings
	{
		[DispId(30000062)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}

	[DispId(40000002)]
	AeccPipeNetworks PipeNetworks
	{
		[DispId(40000002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
	}
}
