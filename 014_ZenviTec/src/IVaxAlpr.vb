Imports SyriRen
Imports BeldeNix

''' <summary>
''' Public contract of the VaxALPR system. Initialize returns an error code rather than a Boolean,
''' and GetPlates may return Nothing, so callers must check both.
''' </summary>
Public Interface IVaxAlpr
    ''' <summary>
    ''' Retrieves the current VaxALPR system metrics.
    ''' </summary>
    ''' <returns>A <see cref="AlprMetrics"/> object containing the current metrics values.</returns>
    Function GetMetrics() As AlprMetrics
    ''' <summary>
    ''' Resets the metrics to zero.
    ''' </summary>
    Sub ResetMetrics()
    ''' <summary>
    ''' Initializes the VaxALPR system with the given configuration.
    ''' </summary>
    ''' <param name="config_file">Configuration file (optional)</param>
    ''' <param name="my_log">Logger</param>
    ''' <returns>Error code</returns>
    Function Initialize(config_file As String, my_log As ILogger) As Integer

    Function IsOn() As Boolean
    ''' <summary>
    ''' Signals to the VaxALPR system that a system reset is needed.
    ''' </summary>
    Sub Signaled()

    ''' <summary>
    ''' Takes a VxImage and returns a Boolean result for the submitted frame.
    ''' </summary>
    Function ProcessFrameAsynchro(vx_image As VxImage) As Boolean

    ''' <summary>
    ''' Retrieves a list of VaxALPR plates.
    ''' </summary>
    ''' <returns>A list of <see cref="AlprPlate"/> objects, or <c>Nothing</c> if no plates are available.</returns>
    Function GetPlates() As List(Of AlprPlate)

    ''' <summary>
    ''' Shuts down the VaxALPR system.
    ''' </summary>
    Sub Shutdown()

End Interface
