''' <summary>
''' A video source that cannot be created or opened.
''' </summary>
Public Class ZalvinorVideoException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
