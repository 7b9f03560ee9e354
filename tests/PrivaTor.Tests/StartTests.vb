Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11" (display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11" (display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11" (display As IntPtr, window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11" (display As IntPtr, window As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11" (display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, message As IntPtr()) As Integer

    ''' <summary>
    ''' Closes the top window of this title on the display as its close box would; False when none
    ''' shows within the time.
    ''' </summary>
    Private Shared Function CloseWindow(title As String, seconds As Integer) As Boolean
        Dim display = XOpenDisplay(IntPtr.Zero)
        Try
            Dim clock = Stopwatch.StartNew()
            While clock.Elapsed.TotalSeconds < seconds
                Dim root, parent, children As IntPtr, count As Integer
                XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count)
                For i = 0 To count - 1
                    Dim window = Marshal.ReadIntPtr(children, i * IntPtr.Size), name As IntPtr
                    If XFetchName(display, window, name) <> 0 AndAlso Marshal.PtrToStringAnsi(name) = title Then
                        ' A ClientMessage (33) of WM_PROTOCOLS, format 32, asking WM_DELETE_WINDOW (the 64-bit XEvent layout).
                        Dim message(23) As IntPtr
                        message(0) = New IntPtr(33) : message(3) = display : message(4) = window
                        message(5) = XInternAtom(display, "WM_PROTOCOLS", False) : message(6) = New IntPtr(32)
                        message(7) = XInternAtom(display, "WM_DELETE_WINDOW", False)
                        Return XSendEvent(display, window, False, IntPtr.Zero, message) <> 0
                    End If
                Next
                Thread.Sleep(100)
            End While
            Return False
        Finally
            XCloseDisplay(display)
        End Try
    End Function

    <Fact>
    Public Sub StartedItShowsTheDongleLicenceErrorAndEndsWithCodeMinusOne()
        Using started = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(Program.Installed, "PrivaTor.exe")}""") With {.UseShellExecute = False})
            Try
                Assert.True(CloseWindow("License error", 60), "no licence message")
                Assert.True(started.WaitForExit(30000))
                Assert.Equal(255, started.ExitCode)
            Finally
                If Not started.HasExited Then started.Kill()
            End Try
        End Using
    End Sub
End Class
