' Declares a GUID-tagged interface for a video component that is set up with a config file and a
' callback pointer, reports its FPS, and shuts down.
Imports System.Runtime.InteropServices
Imports TorneRo

<Guid("ad1e404b-f138-412d-8992-6dfa413bada0")>
Public Interface IVideoManagerCom
    Delegate Sub OnNewFrameDelegate(ByVal time_stamp As Long, ByVal img_width As Integer, ByVal img_height As Integer, ByVal img_rgb As Byte(), ByVal jpeg_size As Integer, ByVal jpeg As Byte())

    Function Initialize(ByVal config_file As String, ByVal on_new_frame_callback As IntPtr, Optional ByVal video_reconnect As Boolean = True) As Integer
    Function GetFPS() As Double

    Sub Shutdown()
End Interface
