/*
 * Declares managed views of a native camera-source COM object, plus two integer enumerations.
 * IMVIPCameraSource2 exposes connection settings (URL, address, port, credentials, timeout) and
 * runtime statistics. IMVIPCameraSource3 adds audio, lost-connection text and timestamp settings.
 * Every member is implemented by the COM object, so a call from managed code goes through the
 * object's vtable and is marshaled by the runtime. For these IUnknown-based imports, the order in
 * which members are declared fixes the vtable slot each call uses, so the declarations must stay
 * in the native layout's order.
 */
namespace MVIPCameraSource {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the interface ID the runtime asks for through QueryInterface when a COM object
    /// is cast to this interface. If the object does not support it, the cast throws
    /// InvalidCastException. Because the interface is IUnknown-based, calls bind by vtable
    /// position: slots start after IUnknown's three methods, and each member takes the next slot in
    /// declaration order. DispId is used only by IDispatch-based late binding, not by these calls.
    /// </summary>
    [ComImport()]
    [Guid("00816D4E-40F5-4048-8C0A-85FE122CAF70")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMVIPCameraSource2 : IMVIPCameraSource {
        /// <summary>
        /// Each property takes two consecutive slots, getter first and then setter. The string
        /// crosses as a BSTR in both directions. The marshaler turns the returned BSTR into a
        /// managed string, and passes the setter's value as a BSTR marked In only.
        /// </summary>
        [DispId(1610678272)]
        string URL { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678274)]
        string Domain { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678276)]
        string Address { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Int is a 4-byte blittable value, so it needs no MarshalAs. Its getter and setter still
        /// take two slots, like the string properties.
        /// </summary>
        [DispId(1610678278)]
        int Port { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678280)]
        string CGIFile { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678282)]
        string CGIParameters { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678284)]
        string User { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678286)]
        string Password { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678288)]
        int Timeout { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// PreserveSig is not set, so the native method returns an HRESULT and the declared return
        /// value comes back through a trailing out parameter. A failing HRESULT is raised as a
        /// managed exception, usually COMException, instead of being returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetSocketState();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumOfReconnects();

        /// <summary>
        /// Long is 64-bit, so the counter can exceed the int range without overflowing on the
        /// managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        long GetKBReceived();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        long GetNumOfPackets();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetCurrentBPS();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetAverageBPS();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        long GetNumImages();

        /// <summary>
        /// The double is returned as an 8-byte floating-point value through the same out parameter
        /// as the other getters.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double GetFPS();

        /// <summary>
        /// A void member still returns an HRESULT natively. A failure therefore throws an exception
        /// rather than being silently ignored.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Reconnect();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ResetStatistics();

        /// <summary>
        /// Without MarshalAs, a bool in a COM interop signature is marshaled as a VARIANT_BOOL by
        /// default. Any nonzero native value reads as true.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInitialized();

    }

    /// <summary>
    /// In COM interop, members of a base interface do not add slots to a derived interface's
    /// vtable. That is why every IMVIPCameraSource2 member is declared again here, in the same
    /// order, so this interface's vtable starts with the same slots. The Guid gives a separate
    /// interface ID, so an object may support version 2 without supporting this one.
    /// </summary>
    [ComImport()]
    [Guid("18676E62-E71E-44B3-A233-D3367CCD0FFF")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMVIPCameraSource3 : IMVIPCameraSource2 {
        /// <summary>
        /// These repeated declarations must match IMVIPCameraSource2 exactly in order and
        /// signature. Moving, removing or retyping one shifts every later slot, and calls such as
        /// EnableAudio would then reach a different native method with mismatched arguments.
        /// </summary>
        [DispId(1610678272)]
        string URL { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678274)]
        string Domain { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678276)]
        string Address { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678278)]
        int Port { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678280)]
        string CGIFile { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678282)]
        string CGIParameters { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678284)]
        string User { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678286)]
        string Password { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(1610678288)]
        int Timeout { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetSocketState();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumOfReconnects();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        long GetKBReceived();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        long GetNumOfPackets();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetCurrentBPS();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetAverageBPS();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        long GetNumImages();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double GetFPS();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Reconnect();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ResetStatistics();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInitialized();

        /// <summary>
        /// The members added by this interface come after all the repeated ones, so they occupy the
        /// slots that follow IsInitialized. Their DispIds use a separate range from the repeated
        /// members, which matters only for IDispatch callers.
        /// </summary>
        [DispId(1610743808)]
        bool EnableAudio { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Like the other string properties, this passes and returns a BSTR. A new value is sent
        /// only when the setter is called.
        /// </summary>
        [DispId(1610743810)]
        string LostConnectionText { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// The mode is a plain int, so the native side decides which values it accepts.
        /// </summary>
        [DispId(1610743812)]
        int TimestampMode { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In()] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
    }

    /// <summary>
    /// The values are numbered explicitly from 0 to 57 so that each name keeps the integer the
    /// native side uses. Inserting or renumbering a member would change what an existing integer
    /// means. The underlying type is int, and casting an unlisted integer to this enum gives an
    /// unnamed value rather than an error.
    /// </summary>
    public enum _MV_COM_EVENTS {
        MV_ALGORITHM_START_EVENT = 0,
        MV_ALGORITHM_END_EVENT = 1,
        MV_IMAGE_CAPTURE_START_EVENT = 2,
        MV_IMAGE_CAPTURE_END_EVENT = 3,
        MV_IO_DATA_RECEIVE_EVENT = 4,
        MV_CALIBRATION_VALID_IMAGE_EVENT = 5,
        MV_CALIBRATION_FINISHED_EVENT = 6,
        MV_START_RECORDING_EVENT = 7,
        MV_STOP_RECORDING_EVENT = 8,
        MV_CANT_OPEN_COM_PORT_EVENT = 9,
        MV_CANT_WRITE_TO_COM_PORT_EVENT = 10,
        MV_CANT_READ_FROM_COM_PORT_EVENT = 11,
        MV_CANT_GET_EVENT_FROM_COM_PORT_EVENT = 12,
        MV_PLAYLIST_ADD_ITEM_EVENT = 13,
        MV_PLAYLIST_REMOVE_ITEM_EVENT = 14,
        MV_PLAYLIST_NEW_CURRENT_ITEM_EVENT = 15,
        MV_PLAYLIST_ITEM_CHANGED_EVENT = 16,
        MV_MOTION_START_EVENT = 17,
        MV_MOTION_END_EVENT = 18,
        MV_RECORD_START_EVENT = 19,
        MV_RECORD_END_EVENT = 20,
        MV_WATCHDOG_RELEASE_EVENT = 21,
        MV_WATCHDOG_FINISHED_EVENT = 22,
        MV_FILEWRITER_NEXT_FILE_EVENT = 23,
        MV_FILEWRITER_INVALID_OUTPUT_PATH_EVENT = 24,
        MV_FILEWRITER_INVALID_VIDEO_ENCODER_EVENT = 25,
        MV_FILEWRITER_INVALID_AUDIO_ENCODER_EVENT = 26,
        MV_FILEWRITER_LOW_DISKSPACE_EVENT = 27,
        MV_RXTXCONNECTION_ON_EVENT = 28,
        MV_RXTXCONNECTION_OFF_EVENT = 29,
        MV_IP_CAMERA_RECONNECT_EVENT = 30,
        MV_IP_CAMERA_INITIALIZED_EVENT = 31,
        MV_TICKER_TEXT_COMPLETE = 32,
        MV_IP_CAMERA_GIO_START_EVENT = 33,
        MV_IP_CAMERA_GIO_END_EVENT = 34,
        MV_IP_CAMERA_VIDEO_LOST_EVENT = 35,
        MV_BUFFER_ACCESS_BUFFERS_AVAILABLE = 36,
        MV_BUFFER_ACCESS_BUFFERS_UNAVAILABLE = 37,
        MV_SERIOUS_NETWORK_ERROR = 38,
        MV_STREAM_CORRELATION_VIDEO_EVENT = 39,
        MV_STREAM_CORRELATION_AUDIO_EVENT = 40,
        MV_END_OF_FILE_EVENT = 41,
        MV_OPEN_FILE_FINISHED_EVENT = 42,
        MV_NETWORK_SENDER_STARTED = 43,
        MV_NETWORK_SENDER_PAUSED = 44,
        MV_NETWORK_SENDER_STOPPED = 45,
        MV_NETWORK_SENDER_EXITED = 46,
        MV_NETWORK_RECEIVER_LOST_PACKET = 47,
        MV_NETWORK_RECEIVER_LOST_SAMPLE = 48,
        MV_NETWORK_CONNECTED = 49,
        MV_NETWORK_DISCONNECTED = 50,
        MV_NO_MOTION_DETECTED = 51,
        MV_IMAGE_SEQUENCE_START = 52,
        MV_IMAGE_SEQUENCE_END = 53,
        MV_IMAGE_SEQUENCE_ERROR_NO_IMAGE = 54,
        MV_VIDEOOVERLAY_START_AUTOPAUSE = 55,
        MV_VIDEOOVERLAY_RESUME_AUTOPAUSE = 56,
        MV_JINGLE_DETECTED = 57,
    }

    /// <summary>
    /// The four states are numbered 0 to 3 with explicit values, so they keep their integers. A
    /// cast from any other int still succeeds but matches none of the names, so a switch over this
    /// enum needs a default case.
    /// </summary>
    public enum _MV_SOCKET_STATE {
        MV_SOCKET_DISCONNECTED = 0,
        MV_SOCKET_CONNECTED = 1,
        MV_SOCKET_RECEIVING = 2,
        MV_SOCKET_IDLE = 3,
    }
}
