Option Explicit On
Imports SyriRen
Imports BeldeNix
Imports System.IO

Friend Class ResultsTextFile

#Region "Private Methods"

#Region "History text file"

    ''' <summary>
	''' Save data into the application daily datafile; for every recognition, a line is appended to the current file.
	''' </summary>
	''' <param name="instance_id">Identifier of the current instance</param>
	''' <param name="dir_results">Current date and directory to send data</param>
	''' <param name="alpr_plate">The plate to save</param>
	''' <remarks></remarks>
	Public Sub SavePlateToHistory(instance_id As Integer, ByVal dir_results As String, ByVal alpr_plate As AlprPlate)

		Dim time_stamp As DateTime
		Dim str_file As String
        Dim str_line As String
        Dim sw As StreamWriter

		' A plate reading exactly "Unknown" (case-sensitive) gets no history line.
		If (alpr_plate.PlateNumber = "Unknown") Then
			Exit Sub
		End If

		'Get the current date
        time_stamp = New DateTime(alpr_plate.TimeStamp * 10000)

		str_file = String.Format("{0}\{1:00}{2:00}{3:0000}.txt", dir_results, time_stamp.Day, time_stamp.Month, time_stamp.Year)
		' Negative widths left-align and pad each field into fixed columns. Instance 7 becomes "7"
		' followed by five spaces.
		str_line = String.Format("{0,-6}{1:00}:{2:00}:{3:00}.{4,-7:000}{5:00}/{6:00}/{7,-8:0000}{8,-12}{9,-12:0.00}{10,-10:0}{11,-10:0}{12,-8:0}{13,-8}{14,-3:0}", instance_id, time_stamp.Hour, time_stamp.Minute, time_stamp.Second, time_stamp.Millisecond, time_stamp.Day, time_stamp.Month, time_stamp.Year, alpr_plate.PlateNumber, alpr_plate.GlobalConfidence, alpr_plate.AvgDigitsHeight, alpr_plate.ProcessingTimeOCR, alpr_plate.MultiplateRate, alpr_plate.PlateCountry, alpr_plate.RoiId)
		' One "char(conf) " pair is appended per character. NumCharacters must not exceed the
		' length of PlateNumber, or Chars throws.
		For i_conf As Integer = 0 To alpr_plate.NumCharacters - 1
			str_line = str_line & String.Format("{0}({1:0.00}) ", alpr_plate.PlateNumber.Chars(i_conf), alpr_plate.GetCharacterConfidence(i_conf))
		Next

		' Create datafile object to append one line
        sw = New StreamWriter(str_file, True)

		' Append one recognition line to the history file
        sw.WriteLine(str_line)

        ' Close the file
        sw.Close()

	End Sub

#End Region

#End Region

End Class
