/*
 * Declares the outgoing dispatch interface of a profiles container and a matching delegate, so
 * managed code can handle its requests for the current object ID or object set.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Replicator
{
	[ComVisible(false)]
	public delegate void __ProfilesContainer_CurrentObjSetRequiredEventHandler([In][Out] ref string[] sObjsInCurSet);

	/// <summary>
	/// Dispatch-only, so calls bind by DispId; the by-ref arguments let a handler write values back
	/// to the raiser.
	/// </summary>
	[ComImport]
	[TypeLibType(4240)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("B6089DEB-2DC5-48B0-ABDA-154E8E0448DC")]
	public interface __ProfilesContainer
	{
		[PreserveSig]
		[DispId(1)]
		void CurrentObjRequired([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sCurObjID);

		[PreserveSig]
		[DispId(2)]
		void CurrentObjSetRequired([In][Out] ref string[] sObjsInCurSet);
	}
}
