Option Compare Text

Imports ZenviTec.AlprGlobal
Imports SyriRen

Friend Class MultiplePlateManager

    '--------------------------------------------------------------------------------------------------------------
    '   TMultiplatesMng: Manages list of items plate.
    '   The object provides a mechanism to search multiplates (plates with different transcriptions coming from 
    '   a same vehicle and selects best one, normally the most repeated one, either with/without applying a
    '   distance threshold (Levenshtein distance)).
    '
    ' Notes:
    '   MinNumOccurrences:   Minimum number of occurrences for a multiplate to select best candidate. If there is only one
    '                       occurrence for a plate, it must have the maximum score (levenshtein distance) and it will be
    '                       discarded because too low
    '   MaxNumOccurrences:  Number of occurrences to cancel the multiplate list & get best candidate, whatever the age of
    '                       the multiplate is
    '   MPRecognitionPeriod: Maximum time in miliseconds for searching similar plates in a multiplate list
    '
    '--------------------------------------------------------------------------------------------------------------

    Private _multiPlates As MultiPlateList = Nothing
    Private _analytics As New PlateAnalytics

    Private _mode As AlprConfigDoc.EnumSynchroMode

    ''' <summary>
    '''     Constructor.
    ''' </summary>
    ''' <param name="max_distance_plates">Maximum levenshtein distance among plates in a multiplate
    '''                                   list
    ''' </param>
    ''' <param name="mode">ALPR synchronism mode for processing a frame or multi frame</param>
    Public Sub New(ByVal max_distance_plates As Integer,
                   ByVal mode As AlprConfigDoc.EnumSynchroMode)

        _multiPlates = New MultiPlateList(max_distance_plates)

        _mode = mode

    End Sub

    ''' <summary>
    '''     Add plate to multi-plate
    ''' </summary>
    Public Sub AddPlateAsynchro(ByVal plate_info As AlprPlate)

        _multiPlates.AddPlateAsynchro(plate_info)

    End Sub

    ''' <summary>
    '''     Add plate to multi-plate. Do not check distance among plates
    ''' </summary>
    Public Sub AddPlateSynchro(ByVal plate_info As AlprPlate)

        _multiPlates.AddPlateSynchro(plate_info)

    End Sub

    ''' <summary>
    ''' Extract multi-plates. To extract this multiplate, the frame must be completely processed.
    ''' Then,  returns multi-plates. If function returns empty list, the current ALPR loop has not found anything.
    ''' </summary>
    ''' <param name="multiplate_rate">Return number of plates in multiplate </param>
    Public Function ExtractMultiplatesSynchro(ByRef multiplate_rate As Integer) As List(Of AlprPlate)

        Dim vp_ResultPlates As New List(Of AlprPlate)

        Dim _plateList As PlateCatchedList = Nothing

        'Evaluate to remove
        If _multiPlates.Count = 1 Then

            _plateList = _multiPlates.Item(0)

            multiplate_rate = _plateList.Count

            If multiplate_rate > 0 Then

                Dim plate As AlprPlate = Nothing
                Dim best_plate As PlateCatched = SelectBestPlate(_plateList, False)

                If best_plate IsNot Nothing Then
                    plate = CType(best_plate.Clone(), AlprPlate)
                End If

                If plate IsNot Nothing Then
                    ' Synchronous results never carry a speed. Analytics are skipped, so -1.0
                    ' marks it as unknown.
                    plate.VehicleSpeed = -1.0
                    vp_ResultPlates.Add(plate)
                End If

            End If

            'Remove to avoid being processed again in next cycle
            _plateList.MarkToDelete = True

            _multiPlates.RemoveByMarkToDie()

        End If

        Return vp_ResultPlates

    End Function

    ''' <summary>
    ''' Extract multi-plates. It is selected the best candidate of each multiplate and returns multiplates which are too old, so in
    ''' this case, the current frame have not returned any new multi-plate. If function returns empty list, the current ALRP loop has
    ''' not found any multiplate yet.
    ''' </summary>
    ''' <param name="multiplate_rate"> Return number of plates in multiplate </param>
    Public Function ExtractMultiplatesAsynchro(ByRef multiplate_rate As Integer) As List(Of AlprPlate)

        Dim vp_ResultPlates As New List(Of AlprPlate)

        'loop to accumulate multiplates
        Dim index As Integer = 0

        ' Each group holds at least one reading from creation, so Item(0) exists. index stays 0,
        ' so a group's age is measured from its first reading.
        For Each _plateList As PlateCatchedList In _multiPlates

            'Cancel list. if either multiplate is full or too old
            _plateList.EvalInitTime = _plateList.Item(index).ProcTimeStamp
            _plateList.EvalEndTime = GetTime()

            ' Example: with MPRecognitionPeriod 2000, a group first seen 2500 ms ago is closed
            ' even with few readings. A group reaching MaxNumOccurrences is closed at once.
            Dim bTooOldMultiPlate As Boolean = (_plateList.EvalEndTime - _plateList.EvalInitTime > GetCfg.MPRecognitionPeriod) Or
                                               (_plateList.Count >= GetCfg.MaxNumOccurrences)

            'Select best plate
            If bTooOldMultiPlate Then

                'Insert only if multiplate is bigger or equal MinNumOccurrences
                If _plateList.Count >= GetCfg.MinNumOccurrences Then

                    ' When several groups close in one call, this reports only the count of the
                    ' last one extracted.
                    multiplate_rate = _plateList.Count

                    Dim plate As AlprPlate = Nothing
                    Dim best_plate As PlateCatched = SelectBestPlate(_plateList, True)

                    If best_plate IsNot Nothing Then
                        plate = CType(best_plate.Clone(), AlprPlate)
                    End If

                    If plate IsNot Nothing Then
                        vp_ResultPlates.Add(plate)
                    End If

                End If

                'Remove to avoid being processed again in next cycle
                _plateList.MarkToDelete = True

            End If

        Next

        '-------------------------------------------------------------------------
        ' remove too old multiplates
        '-------------------------------------------------------------------------
        _multiPlates.RemoveByMarkToDie()

        Return vp_ResultPlates

    End Function

    ''' <summary>
    ''' Tie-break order: same text keeps index1, then more characters, then taller digits if they
    ''' differ by 4 or more, then higher confidence. Equal confidence picks index2. Example: heights
    ''' 20.0 and 23.5 differ by 3.5, so confidence decides.
    ''' </summary>
    Private Function GetBestPlateIndex(ByVal index1 As Integer, ByVal index2 As Integer, ByVal plates_list As PlateCatchedList) As Integer

        Dim alpr_plate_1 As PlateCatched = plates_list.Item(index1)
        Dim alpr_plate_2 As PlateCatched = plates_list.Item(index2)

        'Plates have same transcription
        If alpr_plate_1.PlateNumber.Equals(alpr_plate_2.PlateNumber) Then
            Return index1
        End If

        'Compare number of characters
        If alpr_plate_1.NumCharacters <> alpr_plate_2.NumCharacters Then

            'Select the one with more characters
            If alpr_plate_1.NumCharacters > alpr_plate_2.NumCharacters Then
                Return index1
            Else
                Return index2
            End If

        End If

        'Compare average height of digits
        Dim differ As Double = Math.Abs(alpr_plate_1.AvgDigitsHeight - alpr_plate_2.AvgDigitsHeight)
        If differ >= 4 Then

            If alpr_plate_1.AvgDigitsHeight > alpr_plate_2.AvgDigitsHeight Then
                Return index1
            Else
                Return index2
            End If

        End If

        'Select the one with more global confidence
        If alpr_plate_1.GlobalConfidence > alpr_plate_2.GlobalConfidence Then
            Return index1
        Else
            Return index2
        End If

    End Function

    '
    ' Description: Select best plate in terms of score, size of first plate digit and number of occurrences
    '
    '   alg1: If number of plates is lower than 2, select first one
    '         If number of plates equals 2, select the best one comparing plate numbers and the size of
    '         the first plate digit
    '         If number of plates is higher than 2, count the number of occurrences of the first plate and
    '         compare with rest of plates.
    '         If number of occurrences are the same for all the rest of plates, select the plate with max score
    '         If number of occurrences is not the same, select the first most repeated
    '
    Private Function Algorithm1(ByVal plates_list As PlateCatchedList) As Integer

        Dim current_index As Integer

        'Get number of plates in the current list
        Dim num_plates As Integer = plates_list.Count

        If num_plates = 1 Then

            current_index = 0

        ElseIf num_plates = 2 Then

            current_index = GetBestPlateIndex(0, 1, plates_list)

        Else

            If num_plates > 2 Then

                'Count number of times the first result appears in the list
                Dim number_of_occurrences As Integer = 0

                ' Counts adjacent equal pairs. num_plates - 1 pairs means every reading is the
                ' same.
                For i As Integer = 1 To num_plates - 1

                    If plates_list.Item(i).PlateNumber = plates_list.Item(i - 1).PlateNumber Then
                        number_of_occurrences += 1
                    End If

                Next

                'All the results for the multiplate are the same
                If number_of_occurrences = num_plates - 1 Then

                    current_index = 0

                Else

                    'Check whether the current plate has the same number of occurrences
                    'There are several plates with the same number of occurrences
                    number_of_occurrences = 0

                    ' Counts equal pairs over all positions. Zero means every reading is distinct.
                    For i As Integer = 0 To num_plates - 2

                        For j As Integer = i + 1 To num_plates - 1

                            If plates_list.Item(i).PlateNumber = plates_list.Item(j).PlateNumber Then
                                number_of_occurrences += 1
                            End If

                        Next

                    Next

                    If number_of_occurrences = 0 Then

                        Dim try_index As Integer = 0

                        'Select the best according to score
                        For i As Integer = 1 To num_plates - 1
                            ' Running best. Passing the current winner as index2 lets it keep ties
                            ' on confidence.
                            try_index = GetBestPlateIndex(i, try_index, plates_list)
                        Next

                        current_index = try_index

                    Else

                        'Sort the list of plates by name to group similar numbers
                        plates_list.Sort()

                        'Create list of pairs (Index of last plate in list of repeated plates | Num Occurrences)
                        Dim mostRepeatedList As New List(Of PairIndexValue)

                        'Set number of occurrences for first element
                        plates_list.Item(0).NumOccurrences = 1

                        For i As Integer = 1 To num_plates - 1

                            If plates_list.Item(i).PlateNumber.Equals(plates_list.Item(i - 1).PlateNumber) Then
                                plates_list.Item(i).NumOccurrences = plates_list.Item(i - 1).NumOccurrences + 1
                            Else

                                plates_list.Item(i).NumOccurrences = 1

                                ' Closes a run and records the index of its last entry with the
                                ' run length. Example: A,A,B,B,B,C gives (1,2), (4,3), (5,1), so
                                ' index 4 wins with 3.
                                mostRepeatedList.Add(New PairIndexValue(i - 1, plates_list.Item(i - 1).NumOccurrences))
                            End If

                        Next

                        mostRepeatedList.Add(New PairIndexValue(num_plates - 1, plates_list.Item(num_plates - 1).NumOccurrences))

                        'Sort the list of pairs by higher number of ocurrences
                        mostRepeatedList.Sort()

                        ' At least one pair repeats and not all readings are equal, so there are
                        ' two or more runs and Item(1) exists.
                        If mostRepeatedList.Item(0).GetValue > mostRepeatedList.Item(1).GetValue Then
                            'Return plate with most occurrences
                            current_index = mostRepeatedList.Item(0).GetIndex
                        ElseIf mostRepeatedList.Item(0).GetValue = mostRepeatedList.Item(1).GetValue Then
                            current_index = GetBestPlateIndex(mostRepeatedList.Item(0).GetIndex, mostRepeatedList.Item(1).GetIndex, plates_list)
                        Else
                            'Something weird happened. Make typical "continue" action??
                            'Something weird happened
                        End If

                    End If

                End If

            Else
                'Something weird happened. Make typical "continue" action??
            End If

        End If

        Return current_index

    End Function

    Private Function SelectFirstIndex(ByVal plates_list As PlateCatchedList, ByVal plate_number As String) As Integer

        For i As Integer = 0 To plates_list.Count - 1

            If plates_list.Item(i).PlateNumber = plate_number Then
                Return i
            End If

        Next

        ' Falls back to index 0 when no entry matches.
        Return 0

    End Function

    Private Function SelectLastIndex(ByVal plates_list As PlateCatchedList, ByVal plate_number As String) As Integer

        Dim last_index As Integer = 0

        For i As Integer = 0 To plates_list.Count - 1

            If plates_list.Item(i).PlateNumber = plate_number Then
                last_index = i
            End If

        Next

        Return last_index

    End Function

    Private Function SelectCentralIndex(ByVal plates_list As PlateCatchedList, ByVal plate_number As String) As Integer

        ' Sized Count + 1, because VB array bounds are upper indexes.
        Dim index_array(plates_list.Count) As Integer

        Dim num_My_plates As Integer = 0

        For i As Integer = 0 To plates_list.Count - 1

            If plates_list.Item(i).PlateNumber = plate_number Then
                index_array(num_My_plates) = i
                num_My_plates += 1
            End If

        Next

        ' Middle match, taking the upper one for even counts. Example: matches at 1, 4 and 6 give
        ' index 4. With no match it returns 0.
        Return index_array(num_My_plates \ 2)

    End Function

    '--------------------------------------------------------------------------------------------------------------
    '   Function: SelectBestPlate(PlatesList: TVPPlateList; const CalculateAnalytics, IsVideoFile: Boolean): TVPPlateInfo;
    '   Description
    '       Select best plate in terms of:
    '           Score
    '           Average size of first characters (ALPR applies NMS to discard small digits).
    '           Number of occurrences
    '
    '--------------------------------------------------------------------------------------------------------------
    Private Function SelectBestPlate(ByVal plates_list As PlateCatchedList,
                                     ByVal calculate_analytics As Boolean) As PlateCatched

        Dim best_plate_index As Integer = -1

        Dim vehicle_dir As TypeVehicleDirection = TypeVehicleDirection.Unknown
        Dim vehicle_speed As Double = -1
        Dim vehicle_make As String = String.Empty
        Dim vehicle_model As String = String.Empty
        Dim vehicle_color As String = String.Empty

        ' Runs before Algorithm1, which may reorder the list, so direction and speed see readings
        ' in arrival order.
        If calculate_analytics Then

            vehicle_dir = _analytics.CalculateVehicleDirection(plates_list)
            vehicle_speed = _analytics.CalculateVehicleSpeed(plates_list, vehicle_dir)

            If GetCfg.SpeedCorrectionValue > 0.0 Then
                ' Example: 50.0 × 1.1 = 55.0. The -1 default is only changed when analytics run.
                vehicle_speed *= GetCfg.SpeedCorrectionValue
            End If

            _analytics.ProcessMMC(plates_list, vehicle_make, vehicle_model, vehicle_color)

        End If

        'New--------------------------------------------------------------------------------
        best_plate_index = Algorithm1(plates_list)
        '-----------------------------------------------------------------------------------

        Dim best_string_plate As String = plates_list.Item(best_plate_index).PlateNumber

        'New--------------------------------------------------------------------------------
        Select Case GetCfg.MultiPlateImageReport

            ' Select first
            Case 1
                best_plate_index = SelectFirstIndex(plates_list, best_string_plate)

                ' Select central
            Case 2
                best_plate_index = SelectCentralIndex(plates_list, best_string_plate)

                ' Select last
            Case 3
                best_plate_index = SelectLastIndex(plates_list, best_string_plate)
        End Select
        '-----------------------------------------------------------------------------------

        ' Add analytics result
        plates_list.Item(best_plate_index).VehicleDirection = vehicle_dir
        plates_list.Item(best_plate_index).VehicleSpeed = vehicle_speed
        plates_list.Item(best_plate_index).VehicleMake = vehicle_make
        plates_list.Item(best_plate_index).VehicleModel = vehicle_model
        plates_list.Item(best_plate_index).VehicleColor = vehicle_color

        'Destroy all ImageOcr within the list
        For i As Integer = 0 To plates_list.Count - 1
            ' Clears ImageOcr on every reading, including the one returned.
            plates_list.Item(i).ImageOcr = Nothing
        Next

        Return plates_list.Item(best_plate_index)

    End Function

End Class
