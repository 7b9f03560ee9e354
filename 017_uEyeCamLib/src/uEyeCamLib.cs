/*
 * Declares the dispatch-only COM event interface through which the camera control reports frames,
 * sequences, triggers, transfer failures and device changes, plus the standard ActiveX mouse,
 * click and error events, and one matching delegate per event. A host hooks a sink implementing
 * this interface to the control, which then calls members by dispatch ID, so the DispId values
 * decide which method runs, not the names or their order. The delegates carry the same signatures
 * so a wrapper can re-raise each call as an ordinary .NET event.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace uEyeCamLib
{
	/// <summary>
	/// Being IDispatch-only, every call arrives through Invoke as a dispatch ID with variant
	/// arguments, and the Guid must match the event interface the control exposes.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[Guid("1E2CF239-B2BB-4F45-8527-3BAF61AF6509")]
	public interface _DuEyeCamEvents
	{
		/// <summary>
		/// Framecount comes from the control with each frame event; nothing here limits its range.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnFrame(int Framecount);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnSequence();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnTrigger();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnTransferFailed();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnDeviceReconnected();

		[DispId(6)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnDeviceRemoved();

		/// <summary>
		/// Removal (ID 7) and Removed (ID 6) are separate events that only their dispatch IDs tell
		/// apart.
		/// </summary>
		[DispId(7)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnDeviceRemoval();

		[DispId(8)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EventOnNewDevice();

		/// <summary>
		/// IDs -600 to -608 are the standard ActiveX stock event IDs; Button and Shift are masks of
		/// pressed buttons and modifier keys, and x and y are pixel positions per the stdole
		/// aliases.
		/// </summary>
		[DispId(-606)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MouseMove(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

		[DispId(-605)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MouseDown(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

		[DispId(-607)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MouseUp(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

		[DispId(-600)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void Click();

		[DispId(-601)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void DblClick();

		/// <summary>
		/// Description and CancelDisplay are passed by reference, so a handler can rewrite the
		/// message or suppress the control's own error display; Scode is marshaled as an HRESULT.
		/// </summary>
		[DispId(-608)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void Error(short Number, [MarshalAs(UnmanagedType.BStr)] ref string Description, [MarshalAs(UnmanagedType.Error)] int Scode, [MarshalAs(UnmanagedType.BStr)] string Source, [MarshalAs(UnmanagedType.BStr)] string HelpFile, int HelpContext, ref bool CancelDisplay);
	}

	/// <summary>
	/// Each delegate mirrors one interface member, attributes included, and ComVisible(false) keeps
	/// it out of exported COM types.
	/// </summary>
	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnFrameEventHandler(int Framecount);

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnSequenceEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnTriggerEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnTransferFailedEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnDeviceReconnectedEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnDeviceRemovedEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnDeviceRemovalEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_EventOnNewDeviceEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_MouseMoveEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_MouseDownEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_MouseUpEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_ClickEventHandler();

	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_DblClickEventHandler();

	/// <summary>
	/// The ref parameters let changes a .NET handler makes flow back to the control.
	/// </summary>
	[ComVisible(false)]
	public delegate void _DuEyeCamEvents_ErrorEventHandler(short Number, [MarshalAs(UnmanagedType.BStr)] ref string Description, [MarshalAs(UnmanagedType.Error)] int Scode, [MarshalAs(UnmanagedType.BStr)] string Source, [MarshalAs(UnmanagedType.BStr)] string HelpFile, int HelpContext, ref bool CancelDisplay);
}
