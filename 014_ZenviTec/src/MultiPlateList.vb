Option Compare Text

Imports ZenviTec.AlprGlobal
Imports SyriRen

''' <summary>
''' Each inner list is one group of readings taken to be the same vehicle. Its first entry is the
''' reference that all later readings are compared with.
''' </summary>
Friend Class MultiPlateList
    Inherits List(Of PlateCatchedList)

    Private _maxDistance As Integer = 0
    Private _timeOut As Integer = 0

    Public Sub New(ByVal max_distance_allowed As Integer)

        MyBase.New

        _maxDistance = max_distance_allowed

    End Sub

    ''' <summary>
    ''' Under Option Compare Text this `=` ignores case. Only each group's first entry is checked.
    ''' </summary>
    Private Function Contained(ByVal plate_number As String) As PlateCatchedList

        For i As Integer = 0 To Count - 1

            If Me(i)(0).PlateNumber = plate_number Then
                Return Me(i)
            End If

        Next

        Return Nothing

    End Function

    '--------------------------------------------------------------------------------------------------------------
    '   Function: AddMultiPlateChild(ActualPlateInfo: TAlprPlateInfo; out PosList: LongInt): Boolean;
    '   Description
    '   Add plate to an existing multi_plate list or create a new multiplate list if not, and add current plate
    '   Return true if a new multiplate list is not necessary
    '--------------------------------------------------------------------------------------------------------------
    Private Function AddMultiPlateChild(ByVal plate_info As AlprPlate) As Boolean

        ' The first group whose head lies within _maxDistance takes the plate, so group order
        ' decides ties. With _maxDistance 0 only readings at distance 0 from a head are merged.
        For i As Integer = 0 To Count - 1

            Dim distance As Integer = vtLevenshteinDistance(plate_info.PlateNumber, Me(i).Item(0).PlateNumber)

            If distance <= _maxDistance Then
                ' Stores the distance to the group head for later display.
                Dim vp_PlateInfoAux As New PlateCatched(plate_info, distance)

                Me(i).Add(vp_PlateInfoAux)
                Return True

            End If

        Next

        Return False

    End Function

    Public Sub DisplayGraph()

        If Count > 0 Then

            TraceLog.AddLog(VaxLogLevel.Log_Info, "Multi-Plates Graph")

            For Each _plateList As PlateCatchedList In Me
                Dim j As Integer = 0

                For Each item_plates As PlateCatched In _plateList

                    ' Expects at least four position values.
                    Dim pos As Integer() = item_plates.PlatePosition

                    Dim text As String = String.Format("({0},T={1},D={2},Nc={3},Conf={4:0.0},AvgHeight={5:0.0})=>Pos({6},{7},{8},{9})", item_plates.PlateNumber,
                                                                                                                                     item_plates.TimeStamp,
                                                                                                                                     item_plates.Distance,
                                                                                                                                     item_plates.NumCharacters,
                                                                                                                                     item_plates.GlobalConfidence,
                                                                                                                                     item_plates.AvgDigitsHeight,
                                                                                                                                     pos(0), pos(1), pos(2), pos(3))

                    ' The group head is logged flush left and its members indented.
                    If j = 0 Then
                        TraceLog.AddLog(VaxLogLevel.Log_Info, text)
                    Else
                        TraceLog.AddLog(VaxLogLevel.Log_Info, "   " & text)
                    End If

                    j += 1

                Next

            Next

            TraceLog.AddLog(VaxLogLevel.Log_Info, "===================================================================")

        End If

    End Sub

    ' Description: Remove from list of multi plates those marked to die
    Private Shared Function PlateRemoveMarkedToDie(ByVal item As PlateCatchedList) As Boolean
        Return item.MarkToDelete
    End Function

    ' Description: Remove from list of multi plates those marked to die
    Public Sub RemoveByMarkToDie()
        ' Groups are flagged during iteration and removed here afterwards, because the list cannot
        ' change inside a For Each over it.
        RemoveAll(AddressOf PlateRemoveMarkedToDie)
    End Sub

    '--------------------------------------------------------------------------------------------------------------
    '   Procedure: AddPlateAsynchro (PlateCatched: TVPPlateInfo)
    '   Description: 
    '       search for an existing multiplate list containing an item with the same plate number,
    '       or search similar plate in multiplate list in case distance is allowed, otherwise create a new multiplate list and add current plate
    '   Note: Multi plate list may contain silimar plates (Levenshtein distance > 0)
    '--------------------------------------------------------------------------------------------------------------
    Public Sub AddPlateAsynchro(ByVal plate_info As AlprPlate)

        ' An exact match (case-insensitive) joins at distance 0 before any similarity search runs.
        Dim _multiPlateAux As PlateCatchedList = Contained(plate_info.PlateNumber)

        'Already in list
        If _multiPlateAux IsNot Nothing Then
            _multiPlateAux.Add(New PlateCatched(plate_info, 0))
        Else
            'Not in list, search for similar plates
            If Not AddMultiPlateChild(plate_info) Then
                'Not similar item, create a new multiplate
                Add(New PlateCatchedList())
                Item(Count - 1).Add(New PlateCatched(plate_info, 0))
            End If

        End If

    End Sub

    '--------------------------------------------------------------------------------------------------------------
    '   Procedure: AddPlateSynchro (PlateCatched: TVPPlateInfo);
    '   Description:
    '--------------------------------------------------------------------------------------------------------------
    Public Sub AddPlateSynchro(ByVal plate_info As AlprPlate)

        If Count = 0 Then
            Add(New PlateCatchedList())
            Item(0).Add(New PlateCatched(plate_info, 0))
        Else
            Item(0).Add(New PlateCatched(plate_info, vtLevenshteinDistance(plate_info.PlateNumber, Item(0).Item(0).PlateNumber)))
        End If

    End Sub

End Class
