Imports VelneRo

''' <summary>
''' Example for 003: receives plate results on a TCP port (first argument, default 9100) and prints
''' each plate until Enter is pressed.
''' </summary>
Module Program

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 9100)
        Dim server As New AlprResultsServer(AddressOf OnNewPlate, AddressOf OnError)
        server.Start(port)
        Console.WriteLine("Receiving plates on port {0}. Press Enter to stop.", port)
        Console.ReadLine()
        server.Shutdown()
    End Sub

    Private Sub OnNewPlate(plate As AlprPlateResult)
        Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} ALPR {1} ROI {2}: {3} {4} {5:0.0}% {6} km/h, {7}",
                          New DateTime(plate.TimeStamp * 10000), plate.AlprId, plate.RoiId, plate.PlateNumber,
                          plate.PlateCountry, plate.GlobalConfidence, plate.VehicleSpeed, plate.VehicleDirection)
    End Sub

    Private Sub OnError(err_msg As String)
        Console.Error.WriteLine(err_msg)
    End Sub
End Module
