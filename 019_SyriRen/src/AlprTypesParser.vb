Imports System.Text

''' <summary>
''' Little-endian conversion of the wire fields. A string travels as an Int32 length and then one
''' byte per character (Latin-1), unless the caller names another encoding.
''' </summary>
Public Class AlprTypesParser
    Private Shared ReadOnly _narrow As Encoding = Encoding.GetEncoding(28591)

    Public Function TypeToByteArray(ByVal value As Object, Optional ByVal enc As Encoding = Nothing) As Byte()
        Select Case True
            Case TypeOf value Is Integer : Return BitConverter.GetBytes(CInt(value))
            Case TypeOf value Is Long : Return BitConverter.GetBytes(CLng(value))
            Case TypeOf value Is Single : Return BitConverter.GetBytes(CSng(value))
            Case TypeOf value Is Double : Return BitConverter.GetBytes(CDbl(value))
            Case TypeOf value Is String : Return If(enc, _narrow).GetBytes(CStr(value))
        End Select
        Throw New ArgumentException("TypeToByteArray(): type not supported: " & value.GetType().ToString())
    End Function

    Public Function BytesConverter(ByVal data As Byte(), ByVal type_name As String, ByVal offset As Integer) As Object
        Select Case type_name
            Case "System.Int32" : Return BitConverter.ToInt32(data, offset)
            Case "System.Int64" : Return BitConverter.ToInt64(data, offset)
            Case "System.Single" : Return BitConverter.ToSingle(data, offset)
            Case "System.Double" : Return BitConverter.ToDouble(data, offset)
        End Select
        Throw New ArgumentException("BytesConverter(): type not supported: " & type_name)
    End Function

    Public Function ExtractInt32(ByVal data As Byte(), ByRef index As Integer) As Integer
        Dim value As Integer = CInt(BytesConverter(data, "System.Int32", index))
        index += 4
        Return value
    End Function

    Public Function ExtractInt64(ByVal data As Byte(), ByRef index As Integer) As Long
        Dim value As Long = CLng(BytesConverter(data, "System.Int64", index))
        index += 8
        Return value
    End Function

    Public Function ExtractSingle(ByVal data As Byte(), ByRef index As Integer) As Single
        Dim value As Single = CSng(BytesConverter(data, "System.Single", index))
        index += 4
        Return value
    End Function

    Public Function ExtractDouble(ByVal data As Byte(), ByRef index As Integer) As Double
        Dim value As Double = CDbl(BytesConverter(data, "System.Double", index))
        index += 8
        Return value
    End Function

    Public Function ExtractString(ByVal data As Byte(), ByRef index As Integer) As String
        Dim length As Integer = ExtractInt32(data, index)
        Dim value As String = _narrow.GetString(data, index, length)
        index += length
        Return value
    End Function
End Class
