Imports System.IO
Imports System.Threading
Imports BeldeNix
Imports SyriRen
Imports ZenviTec

''' <summary>
''' Initializes the in-process ALPR library on a configuration file, gives it the image files as
''' frames 100 ms apart, and prints each plate it returns, waiting 3 s after the last frame for the
''' open multi-plate groups to close.
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: ZenviTecExample <config file> <image file>...")
            Return 1
        End If
        Dim alpr As IVaxAlpr = VaxAlpr.GetIVaxAlpr()
        Dim err As Integer = alpr.Initialize(args(0), Logger.GetILogger(Path.GetTempPath(), 1, False, 0))
        If err <> 0 Then
            Console.WriteLine("Initialize failed: error code " & err)
            Return err
        End If
        Dim t0 As Long = DateTime.Now.Ticks \ 10000
        For i = 1 To args.Length - 1
            alpr.ProcessFrameAsynchro(VxImage.vxCreateFromImage(File.ReadAllBytes(args(i)), t0 + 100 * i))
            While alpr.IsOn() And alpr.GetMetrics().GetNumFramesProcessed() < i
                Thread.Sleep(5)
            End While
            PrintPlates(alpr)
        Next
        For wait = 1 To 30
            Thread.Sleep(100)
            PrintPlates(alpr)
        Next
        alpr.Shutdown()
        Return 0
    End Function

    Private Sub PrintPlates(alpr As IVaxAlpr)
        Dim plates As List(Of AlprPlate) = alpr.GetPlates()
        If plates Is Nothing Then Return
        For Each plate In plates
            Console.WriteLine($"{plate.PlateNumber} country {plate.PlateCountry} confidence {plate.GlobalConfidence:0} direction {plate.VehicleDirection} speed {plate.VehicleSpeed:0.0} {plate.VehicleMake} {plate.VehicleModel} {plate.VehicleColor}")
        Next
    End Sub

End Module
