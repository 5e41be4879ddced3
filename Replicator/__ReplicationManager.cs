/*
 * Declares the outgoing dispatch interface of a replication manager and delegates shaped like its
 * events. ReplicationProgress passes a step, a message ID and a message data object, and its
 * by-ref fCancel flag carries the handler's value back to the raiser.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Replicator
{
	[ComVisible(false)]
	public delegate void __ReplicationManager_ReplicationProgressEventHandler([In] ProgressStep CurStep, [In][MarshalAs(UnmanagedType.BStr)] string sMsgId, [In][MarshalAs(UnmanagedType.IDispatch)] object oMsgData, [In][Out] ref bool fCancel);

	/// <summary>
	/// Same signature as the container's CurrentObjSetRequired delegate, so one handler method fits
	/// either.
	/// </summary>
	[ComVisible(false)]
	public delegate void __ReplicationProfile_CurrentObjSetRequiredEventHandler([In][Out] ref string[] sObjsInCurSet);

	/// <summary>
	/// Dispatch-only, so the event binds by DispId 1 rather than by position.
	/// </summary>
	[ComImport]
	[Guid("C86D6FD3-61A9-4118-8A83-A7D82DA5AAE9")]
	[TypeLibType(4240)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __ReplicationManager
	{
		[PreserveSig]
		[DispId(1)]
		void ReplicationProgress([In] ProgressStep CurStep, [In][MarshalAs(UnmanagedType.BStr)] string sMsgId, [In][MarshalAs(UnmanagedType.IDispatch)] object oMsgData, [In][Out] ref bool fCancel);
	}
}
