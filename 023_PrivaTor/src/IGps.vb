' Declares the GPS contract under a fixed interop GUID: Initialize, GetPosition filling six ByRef
' outputs and reporting success, and Shutdown.
Imports System.Runtime.InteropServices

<Guid("ad1e104b-f139-412d-8992-6dfa413abda2")>
Public Interface IGps

    Function Initialize() As Integer

    Function GetPosition(ByRef time_stamp As Long, ByRef latitude As Double, ByRef longitude As Double, ByRef speed As Double, ByRef altitude As Double, ByRef course As Double) As Boolean

    Sub Shutdown()

End Interface
