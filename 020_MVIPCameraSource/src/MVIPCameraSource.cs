/*
 * Declares managed bindings for a COM camera-source object and its helper interfaces, plus the
 * plumbing that turns the object's outgoing MVFilterMessage callbacks into .NET delegate calls. A
 * caller adding a handler goes through IMVFilterEvents_EventProvider, which on first use looks up
 * a connection point on the wrapped object and then registers one IMVFilterEvents_SinkHelper per
 * handler with Advise. When the COM object raises MVFilterMessage, the connection point calls the
 * matching sink, which forwards the integer message to its stored delegate. Removing a handler
 * unadvises its sink by cookie, and removing the last one releases the connection point, so the
 * next add repeats the lookup. The remaining members are extern declarations that the runtime
 * dispatches to the underlying COM object.
 */
namespace MVIPCameraSource {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Each instance is the sink object handed to Advise for exactly one handler.
    /// ClassInterfaceType.None exposes only the IMVFilterEvents interface it implements, and
    /// FHidden keeps the type out of type-library browsing.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class IMVFilterEvents_SinkHelper : IMVFilterEvents {
        
        /// <summary>
        /// The handler this sink forwards to. The event provider sets it right after Advise
        /// succeeds, and the remove path compares it with Equals to find which sink to drop.
        /// </summary>
        public IMVFilterEvents_MVFilterMessageEventHandler m_MVFilterMessageDelegate;
        
        /// <summary>
        /// Cookie returned by Advise for this sink. Unadvise accepts only this key, so it must be
        /// kept for as long as the sink stays registered.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Called by the connection point when the object raises a message. The null check covers a
        /// sink that is already advised but has no delegate yet, because add_MVFilterMessage calls
        /// Advise before it stores the delegate.
        /// </summary>
        public void MVFilterMessage(int A_1) {
            if ((this.m_MVFilterMessageDelegate != null)) {
                this.m_MVFilterMessageDelegate(A_1);
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly creates sinks. It starts with a zero cookie and
        /// no handler until the provider fills in both.
        /// </summary>
        internal IMVFilterEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_MVFilterMessageDelegate = null;
        }
    }
    
    internal sealed partial class IMVFilterEvents_EventProvider : IMVFilterEvents_Event, IDisposable {
        
        /// <summary>
        /// The wrapped COM object seen as a connection-point container. Only Init uses it, to find
        /// the event connection point.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one sink per added handler, in the order they were added. It is null before the
        /// first add and again after the last remove, and remove_MVFilterMessage checks for that.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// The connection point found by Init. A null value means not yet initialised, and
        /// add_MVFilterMessage takes null as the cue to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Builds an interface ID from the byte table and asks the container for the connection
        /// point with that IID, then starts an empty sink list. The ComTypes FindConnectionPoint
        /// signature returns void, so a failing HRESULT from the container is thrown as an
        /// exception rather than returned as a null point.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            System.Guid tmpIID = new System.Guid(new byte[] {
                        216,
                        236,
                        51,
                        156,
                        193,
                        51,
                        55,
                        74,
                        144,
                        118,
                        170,
                        208,
                        153,
                        247,
                        119,
                        139});
            // Init is only ever called inside the caller's lock on this. Two concurrent first adds
            // therefore cannot both perform the lookup.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            this.m_ConnectionPoint = tmpConnectionPoint;
            // A fresh list on every Init means a reinitialisation after a full remove starts with
            // no stale sinks.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Adds a handler by creating and advising a new sink. Adding the same delegate twice
        /// registers two sinks, and the handler then runs twice per message. Locking on this makes
        /// adds and removes run one at a time.
        /// </summary>
        public void add_MVFilterMessage(IMVFilterEvents_MVFilterMessageEventHandler A_1) {
            lock(this) {
                // The lookup is lazy. It happens on the first add, and again after the last
                // handler was removed and the connection point released.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                IMVFilterEvents_SinkHelper tmpSinkHelper = new IMVFilterEvents_SinkHelper();
                int tmpCookie = 0;
                // If Advise throws, the sink is never added to the list. Apart from a completed
                // Init, the provider is left as it was.
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_MVFilterMessageDelegate = A_1;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Removes only the first sink whose delegate equals the argument. With the same handler
        /// added twice, one remove leaves one registration active. A handler that was never added,
        /// or a remove before any add, does nothing.
        /// </summary>
        public void remove_MVFilterMessage(IMVFilterEvents_MVFilterMessageEventHandler A_1) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    // The count is read once before the loop. The loop breaks right after
                    // RemoveAt, so the shifted indexes are never visited.
                    int tmpCnt = this.m_aEventSinkHelpers.Count;
                    int tmpIndex = 0;
                    for (
                    ; (tmpIndex < tmpCnt); 
                    ) {
                        IMVFilterEvents_SinkHelper tmpSinkHelper = ((IMVFilterEvents_SinkHelper)(this.m_aEventSinkHelpers[tmpIndex]));
                        // Delegate Equals compares target and method, so a newly built delegate
                        // for the same instance and method matches the stored one.
                        if (((tmpSinkHelper.m_MVFilterMessageDelegate != null) 
                                    && tmpSinkHelper.m_MVFilterMessageDelegate.Equals(A_1))) {
                            // Example: with sinks [A, B] and a remove for B's handler, tmpIndex
                            // reaches 1, B is removed and unadvised with its cookie, and since
                            // tmpCnt is 2 the connection point is kept.
                            this.m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // tmpCnt is the count before removal, so 1 means the list is now
                            // empty. The connection point is then released and both fields are set
                            // to null, which returns the provider to its state before Init.
                            if ((tmpCnt == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        tmpIndex = (tmpIndex + 1);
                    }
                }
            }
        }
        
        /// <summary>
        /// Takes the event-source COM object. The cast throws InvalidCastException if the object
        /// does not implement IConnectionPointContainer. No lookup happens here, because Init waits
        /// until the first add.
        /// </summary>
        public IMVFilterEvents_EventProvider(object A_1) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(A_1));
        }
        
        /// <summary>
        /// Only suppresses finalisation. Sinks stay advised until their handlers are removed.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }
    
    [ComImport()]
    [ComSourceInterfaces("MVIPCameraSource.IMVFilterEvents\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("6936D0E3-2723-4501-AF75-2876CF3A4E2C")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public partial class CMVIPCameraSourceClass : IMVIPCameraSource, CMVIPCameraSource, IMVFilterEvents_Event, IMVIPCameraSource2, IMVIPCameraSource3 {
        
        /// <summary>
        /// The runtime supplies these InternalCall bodies by forwarding each call to the COM object
        /// created from the class Guid, which FCanCreate allows. A failing HRESULT from the object
        /// surfaces as an exception. ComSourceInterfaces names IMVFilterEvents as the callback
        /// interface the object raises.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetSocketState();
        
        /// <summary>
        /// Like the other statistics getters here, it returns whatever the COM object reports, with
        /// no caching on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetNumOfReconnects();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern long GetKBReceived();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern long GetNumOfPackets();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetCurrentBPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetAverageBPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern long GetNumImages();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double GetFPS();
        
        /// <summary>
        /// Reconnect and ResetStatistics return nothing. Their only managed-side sign of failure is
        /// an exception from the COM call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Reconnect();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ResetStatistics();
        
        /// <summary>
        /// These public members serve IMVIPCameraSource calls directly. The same operations reached
        /// through IMVIPCameraSource2 or IMVIPCameraSource3 go through the explicit declarations
        /// below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsInitialized();
        
        /// <summary>
        /// The connection settings are explicit implementations only, so a caller must hold the
        /// object as IMVIPCameraSource2 or IMVIPCameraSource3 to read or set them. Strings cross as
        /// BSTR in both directions.
        /// </summary>
        extern string IMVIPCameraSource2.URL {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource2.Domain {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource2.Address {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Port is passed as a plain int by value. The managed side applies no range check, so any
        /// validation is left to the COM object.
        /// </summary>
        extern int IMVIPCameraSource2.Port {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        extern string IMVIPCameraSource2.CGIFile {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource2.CGIParameters {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource2.User {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource2.Password {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Timeout is likewise an unchecked int. The shown code gives no unit for it.
        /// </summary>
        extern int IMVIPCameraSource2.Timeout {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// IMVIPCameraSource2 has its own copies of the statistics methods. Each gets a separate
        /// explicit extern entry, which the runtime routes through that interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource2.GetSocketState();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource2.GetNumOfReconnects();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern long IMVIPCameraSource2.GetKBReceived();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern long IMVIPCameraSource2.GetNumOfPackets();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource2.GetCurrentBPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource2.GetAverageBPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern long IMVIPCameraSource2.GetNumImages();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern double IMVIPCameraSource2.GetFPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void IMVIPCameraSource2.Reconnect();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void IMVIPCameraSource2.ResetStatistics();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern bool IMVIPCameraSource2.IsInitialized();
        
        /// <summary>
        /// The IMVIPCameraSource3 block repeats every IMVIPCameraSource2 member and adds
        /// EnableAudio, LostConnectionText and TimestampMode at the end.
        /// </summary>
        extern string IMVIPCameraSource3.URL {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource3.Domain {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource3.Address {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern int IMVIPCameraSource3.Port {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        extern string IMVIPCameraSource3.CGIFile {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource3.CGIParameters {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource3.User {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern string IMVIPCameraSource3.Password {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        extern int IMVIPCameraSource3.Timeout {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource3.GetSocketState();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource3.GetNumOfReconnects();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern long IMVIPCameraSource3.GetKBReceived();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern long IMVIPCameraSource3.GetNumOfPackets();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource3.GetCurrentBPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern int IMVIPCameraSource3.GetAverageBPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern long IMVIPCameraSource3.GetNumImages();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern double IMVIPCameraSource3.GetFPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void IMVIPCameraSource3.Reconnect();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void IMVIPCameraSource3.ResetStatistics();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern bool IMVIPCameraSource3.IsInitialized();
        
        extern bool IMVIPCameraSource3.EnableAudio {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// LostConnectionText is a BSTR-marshalled string like the connection settings. The shown
        /// code does not say where the object uses it.
        /// </summary>
        extern string IMVIPCameraSource3.LostConnectionText {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// TimestampMode is an opaque int. This code defines no named values for it, so callers
        /// pass whatever the COM object accepts.
        /// </summary>
        extern int IMVIPCameraSource3.TimestampMode {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
    }
    
    /// <summary>
    /// IUnknown-only interface, so calls go through the vtable with no dispatch lookup. The out
    /// byte parameter marshals as a pointer to a single managed byte.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("3D20EE29-5605-4FDD-B5AF-5BDBB60DC5C2")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMVAbout {
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetAboutData(out byte pbyAboutData);
    }
    
    /// <summary>
    /// GetFilterRegKey returns a BSTR. GetFilterData and PutFilterData pair a count cMax with a
    /// byte passed by reference, which marshals as a pointer to that one byte, and GetMaxDataSize
    /// returns an int from the object.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("5125ADE2-346C-4ECF-B8D5-10F1E550B44D")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMVFilterData {
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetFilterRegKey();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetFilterData([In()] int cMax, out byte pFilterData);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PutFilterData([In()] int cMax, [In()] ref byte pFilterData);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetMaxDataSize();
    }
    
    /// <summary>
    /// The callback interface that IMVFilterEvents_SinkHelper implements and that the connection
    /// point calls on each message. FOleAutomation marks it as restricted to automation-compatible
    /// types, and its single method carries an integer message code.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("9C33ECD8-33C1-4A37-9076-AAD099F7778B")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [TypeLibType(TypeLibTypeFlags.FOleAutomation)]
    public interface IMVFilterEvents {
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MVFilterMessage([In()] int iMessage);
    }
    
    /// <summary>
    /// The signature matches IMVFilterEvents.MVFilterMessage, so a sink passes the message straight
    /// through. ComVisible(false) keeps the delegate type out of COM.
    /// </summary>
    [ComVisible(false)]
    public delegate void IMVFilterEvents_MVFilterMessageEventHandler([In()] int iMessage);
    
    /// <summary>
    /// ComConversionLoss marks that some type-library information could not be carried into this
    /// declaration. GetSymbol16 and GetSymbol32 return raw IntPtr values whose target layout this
    /// code does not describe.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("A60D8C9D-A16B-4E80-BB7B-252CEA4B7B70")]
    [ComImport()]
    [ComConversionLoss()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMVFilterInfo {
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumOfInPins();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumOfOutPins();
        
        /// <summary>
        /// SelectedInfoPin and InfoPinDirection are read-write ints. This code gives no range or
        /// named values for either.
        /// </summary>
        [DispId(1610678274)]
        int SelectedInfoPin {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1610678276)]
        int InfoPinDirection {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Returns three values through out parameters in one call. Width, height and channel count
        /// each also have a single-value getter below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetImageInfo(out int piWidth, out int piHeight, out int piChannel);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetImageWidth();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetImageHeight();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumOfChannels();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        IntPtr GetSymbol16();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        IntPtr GetSymbol32();
    }
    
    /// <summary>
    /// The base statistics interface. CMVIPCameraSourceClass implements it with public extern
    /// methods and also carries explicit copies of these members for IMVIPCameraSource2 and
    /// IMVIPCameraSource3.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("5D8F56EC-DD05-4FA9-ADEC-728112296B74")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMVIPCameraSource {
        
        /// <summary>
        /// Returns the object's socket state as an int. This code defines no named states for the
        /// value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetSocketState();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumOfReconnects();
        
        /// <summary>
        /// KB received and packet count come back as 64-bit values, while the bit-rate getters
        /// return int.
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
        /// Frame rate is the only floating-point statistic, returned as a double straight from the
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double GetFPS();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Reconnect();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ResetStatistics();
        
        /// <summary>
        /// Returns bool across an IUnknown interface. The shown code gives no sign of whether the
        /// object must be initialised before the other members are called.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInitialized();
    }
}
