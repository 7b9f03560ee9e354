''' <summary>
''' Optional block at the end of a plate message: after MSG_BEGIN_RESERVED_DATA come tagged items
''' (an Int32 tag, then the item's own fields) up to the message's end marker.
''' </summary>
Friend Class AlprPlateReservedData
    Implements ICloneable

    Public Const MSG_BEGIN_RESERVED_DATA As Integer = &H50000000
    Private Const RESERVED_PLATE_NUMBER_WIDE_CHAR As Integer = &H50000001
    Private Const RESERVED_HOT_LIST As Integer = &H50000002
    Private Const RESERVED_STRING As Integer = &H50000003
    Private Const RESERVED_GPS As Integer = &H50000004
    Private Const RESERVED_SPEED As Integer = &H50000005

    Private _hotLists As New List(Of ReservedHotList)
    Private _strings As New List(Of ReservedString)
    Private _speed As ReservedSpeed = Nothing
    Private _plateNumberWide As ReservedPlateNumberWideChar = Nothing

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As AlprPlateReservedData = CType(MemberwiseClone(), AlprPlateReservedData)
        copy._hotLists = New List(Of ReservedHotList)(_hotLists)
        copy._strings = New List(Of ReservedString)(_strings)
        Return copy
    End Function

    ''' <summary>
    ''' Reads the items that follow the begin marker, replacing what an earlier message left. Any
    ''' other tag, the end marker among them, ends the block.
    ''' </summary>
    Public Sub Decode(ByVal data As Byte(), ByRef index As Integer)
        Dim parser As New AlprTypesParser()
        _hotLists.Clear()
        _strings.Clear()
        _speed = Nothing
        _plateNumberWide = Nothing
        While index + 4 <= data.Length
            Select Case parser.ExtractInt32(data, index)
                Case RESERVED_PLATE_NUMBER_WIDE_CHAR
                    _plateNumberWide = New ReservedPlateNumberWideChar()
                    _plateNumberWide.parse(data, index)
                Case RESERVED_HOT_LIST
                    Dim item As New ReservedHotList(ReservedHotList.TypeHotList.RESERVED_WHITE_LIST)
                    item.parse(data, index)
                    _hotLists.Add(item)
                Case RESERVED_STRING
                    Dim item As New ReservedString()
                    item.parse(data, index)
                    _strings.Add(item)
                Case RESERVED_GPS
                    ' Read only to step over it: no caller asks for the position.
                    Call New ReservedGps().parse(data, index)
                Case RESERVED_SPEED
                    _speed = New ReservedSpeed()
                    _speed.parse(data, index)
                Case Else
                    Exit While
            End Select
        End While
    End Sub

    Public Function GetReservedHotList(ByVal type_list As ReservedHotList.TypeHotList) As ReservedHotList
        Return _hotLists.Find(Function(item) item.GetListType = type_list)
    End Function

    Public Function GetStringCode(ByVal string_code As ReservedString.TypeStringCode) As ReservedString
        Return _strings.FindLast(Function(item) item.GetStringType = string_code)
    End Function

    Public Function GetSpeed() As ReservedSpeed
        Return _speed
    End Function

    Public Function GetReservedPlateNumberWideString() As ReservedPlateNumberWideChar
        Return _plateNumberWide
    End Function
End Class
