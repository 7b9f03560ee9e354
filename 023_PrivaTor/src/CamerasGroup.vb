''' <summary>
''' Holds a group id and a list of ALPR file names kept free of duplicate strings by add_file. The
''' copy constructor, which Clone uses, copies the entries into a fresh list, so a clone can be
''' edited without touching the original.
''' </summary>
<Serializable()>
Public Class CamerasGroup
    Implements ICloneable

    ' Stores the Cameras's group
    Dim _id As String
    Dim _alpr_files As New List(Of String)

    Public Sub New(group_id As String)

        _id = group_id

    End Sub

    Public Sub New(obj As CamerasGroup)

        _id = obj._id
        _alpr_files.Clear()

        For Each alpr As String In obj._alpr_files

            _alpr_files.Add(alpr)

        Next

    End Sub

    Public Function add_file(ByVal file_name As String) As Boolean

        ' Duplicates are detected by exact string only, so the same file under another path is
        ' still added.
        Dim b_existing_file As Boolean = _alpr_files.Contains(file_name)
        If b_existing_file Then

            ' The file already exists
            Return False

        End If

        ' New entry
        _alpr_files.Add(file_name)

        Return True

    End Function

    Public Sub remove_file(file_name As String)

        _alpr_files.Remove(file_name)

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

        Return New CamerasGroup(Me)

    End Function

    Public Function Contains(ByVal file_name As String) As Boolean

        If _alpr_files.Contains(file_name) Then

            Return True

        End If

        ' The second pass compares file names only, so C:\a\cam1.bin matches D:\b\cam1.bin.
        For Each item As String In _alpr_files

            If IO.Path.GetFileName(item) = IO.Path.GetFileName(file_name) Then

                Return True

            End If

        Next

        Return False

    End Function

    Property Id() As String
        Get
            Return _id
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property

    Public ReadOnly Property GetAlprFiles() As List(Of String)
        Get
            ' Returns the live list, so changes made through it alter this group and bypass the
            ' duplicate check in add_file.
            Return _alpr_files
        End Get
    End Property

    Public ReadOnly Property GetNumFiles() As Integer
        Get
            Return _alpr_files.Count
        End Get
    End Property

    Public Function GetAlprFile(ByVal index As Integer) As String

        ' An index at or past Count yields Nothing rather than an exception.
        Return If(index < _alpr_files.Count, _alpr_files(index), Nothing)

    End Function
End Class
