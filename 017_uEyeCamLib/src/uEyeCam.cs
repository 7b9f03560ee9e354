namespace uEyeCamLib {
    using System.Runtime.InteropServices;

    // The interop companions that tlbimp writes beside the control's coclass: its default interface and its event interface.
    [ComImport()]
    [Guid("F41BAB2D-7F06-4865-8CFD-DF8DD0467115")]
    [CoClass(typeof(uEyeCamClass))]
    public interface uEyeCam : _DuEyeCam {
    }

    [ComVisible(false)]
    public interface _DuEyeCamEvents_Event {
    }
}
