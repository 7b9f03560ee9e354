namespace MVIPCameraSource {
    using System.Runtime.InteropServices;
    
    // The interop companions that tlbimp writes beside the coclass: its default interface and its event interface.
    [ComImport()]
    [Guid("5D8F56EC-DD05-4FA9-ADEC-728112296B74")]
    [CoClass(typeof(CMVIPCameraSourceClass))]
    public interface CMVIPCameraSource : IMVIPCameraSource, IMVFilterEvents_Event {
    }
    
    [ComVisible(false)]
    [ComEventInterface(typeof(IMVFilterEvents), typeof(IMVFilterEvents_EventProvider))]
    public interface IMVFilterEvents_Event {
        event IMVFilterEvents_MVFilterMessageEventHandler MVFilterMessage;
    }
    
    public partial class CMVIPCameraSourceClass {
        public virtual extern event IMVFilterEvents_MVFilterMessageEventHandler MVFilterMessage;
    }
    
    internal sealed partial class IMVFilterEvents_EventProvider {
        event IMVFilterEvents_MVFilterMessageEventHandler IMVFilterEvents_Event.MVFilterMessage {
            add { add_MVFilterMessage(value); }
            remove { remove_MVFilterMessage(value); }
        }
    }
}
