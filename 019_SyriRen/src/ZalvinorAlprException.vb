''' <summary>
''' Exception that carries an integer error code along with its message; GetErrorCode returns the
''' code passed to the constructor.
''' </summary>
Public Class ZalvinorAlprException
    Inherits Exception
    Private _errorCode As Integer = 0

    Public Sub New(ByVal error_code As Integer, ByVal msg As String)
        MyBase.New(msg)
        _errorCode = error_code
    End Sub

    Public ReadOnly Property GetErrorCode() As Integer
        Get
            Return _errorCode
        End Get
    End Property
End Class
