Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports VaxAlpr3

'------------------------------------------------------------------------------
Module FuncsGlobal

    Public _liteProperties As CLiteProperties = New CLiteProperties

    Public _container As Pelrarix.Common.Composition.IContainer = Nothing

    ''' <summary>
    ''' converts a string to a double
    ''' </summary>
    ''' <param name="str_number">number in string format</param>
    ''' <returns>double containing the parameter converted to a double</returns>
    ''' <remarks>
    ''' In Spanish culture the decimal separator is a comma ( , )
    ''' In English culture the decimal separator is a point ( . )
    ''' </remarks>
    Public Function StringToDouble(ByVal str_number As String) As Double

        Dim str_aux_number As String = ""
        Dim sep_system As Char

        sep_system = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)

        ' Whichever of point or comma is not the system separator is swapped for it, so "1,5" and
        ' "1.5" both read as 1.5.
        If sep_system = "."c Then
            str_aux_number = str_number.Trim().Replace(","c, sep_system)
        Else
            str_aux_number = str_number.Trim().Replace("."c, sep_system)
        End If

        If Not IsNumeric(Double.Parse(str_aux_number)) Then
            Throw New Exception("")
        End If

        Return Double.Parse(str_aux_number)


    End Function

    ''' <summary>
    ''' converts a double to a string
    ''' </summary>
    ''' <param name="value">value to be converted</param>
    ''' <param name="num_decimals">number of decimals after the period</param>
    ''' <returns>converted double to string</returns>
    Public Function DoubleToString(ByVal value As Double, ByVal num_decimals As Integer) As String

        Dim s_formats As String() = New String() {"F0", "F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12"}

        ' Clamped to 0..12 so it indexes s_formats.
        If num_decimals < 0 Then
            num_decimals = 0
        End If
        If num_decimals > 12 Then
            num_decimals = 12
        End If

        ' A decimal comma comes out as a point, so 1.5 with one decimal gives "1.5" in either
        ' culture.
        Return value.ToString(s_formats(num_decimals)).Replace(",", ".")

    End Function


    ''' <summary>
    ''' gets the value of a GUI integer variable
    ''' </summary>
    ''' <param name="value">integer variable to set its value</param>
    ''' <param name="str_value">text set by the user to be checked</param>
    ''' <param name="min_value">minimun value</param>
    ''' <param name="max_value">maximum value</param>
    ''' <param name="str_field">field name to display an error message</param>
    ''' <returns>True if the GUI value is correct</returns>
    Public Function proc_integer_value(ByRef value As Integer, ByVal str_value As String, ByVal min_value As Integer, ByVal max_value As Integer, ByVal str_field As String) As Boolean

        If Not IsNumeric(str_value) Then
            MsgBox(str_field + " value must be numeric" _
                   , MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
            proc_integer_value = False
        Else
            ' IsNumeric also accepts fractional text, which the conversion rounds, so "2.6"
            ' becomes 3; text outside the Integer range is reported as an invalid value. value is
            ' written before the range check, so the caller gets it even when False is returned.
            Try
                value = CType(str_value, Integer)
            Catch ex As OverflowException
                MsgBox(str_field + ": invalid value" _
                       , MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
                Return False
            End Try
            ' Both limits are inclusive.
            If value < min_value Or value > max_value Then
                MsgBox(str_field + ": invalid value" _
                       , MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
                proc_integer_value = False
            Else
                proc_integer_value = True
            End If
        End If

    End Function

    ''' <summary>
    ''' gets the default save directory
    ''' </summary>
    Public Function GetDefaultSaveDirectory() As String

        Dim base_dir As String = Environment.GetEnvironmentVariable("VAXALPR_DIR")
        Dim file_dir As String = Environment.CurrentDirectory
        ' Comparing a string with Nothing compares it with an empty string, so a VAXALPR_DIR that
        ' is set but empty also falls back to the working directory.
        If base_dir <> Nothing Then
            file_dir = base_dir + "\cfg"
        Else
            file_dir = file_dir + "\cfg"
        End If

        Return file_dir
    End Function

    ''' <summary>
    ''' Return of the export file name using the alprfilename
    ''' </summary>
    ''' <param name="alpr_file">input alpr name</param>
    Public Function GetExportFileNameFromAlprFile(ByVal alpr_file As String) As String
        ' "C:\cfg\cam1.alpr" gives "C:\cfg\cam1.txt".
        Return IO.Path.GetDirectoryName(alpr_file) & "\" &
            IO.Path.GetFileNameWithoutExtension(alpr_file) + ".txt"
    End Function

    Public Function TestRTSPAddressFormat(ByVal ip_address As String) As Boolean
        ' The pattern is not anchored, so a match anywhere in the text is enough.
        Dim rtspRgx As String = "((((rtsp|onvif):(?:\/\/)?)(?:[-;:&=\+\$,\w]+@)?[A-Za-z0-9.-]+|(?:www.|[-;:&=\+\$,\w]+@)[A-Za-z0-9.-]+)((?:\/[\+~%\/.\w-_]*)?\??(?:[-\+=&;%@.\w_]*)#?(?:[\w]*))?)"
        Dim rtspRegTest As Regex
        rtspRegTest = New Regex(rtspRgx)
        Dim validRTSP As Boolean = rtspRegTest.IsMatch(ip_address)
        Return validRTSP
    End Function

    Public Function TestIPAddressFormat(ByVal ip_address As String) As Boolean

        Dim ipRegr As String = "^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$"
        Dim ipRegTest As Regex

        ipRegTest = New Regex(ipRegr)
        Dim validIp = ipRegTest.IsMatch(ip_address)

        Return validIp
    End Function

    Public Function TestPortNumber(ByVal port_number As Integer) As Boolean
        ' Valid ports are 1 to 65535.
        Return port_number > 0 And port_number < 65536
    End Function

End Module
'------------------------------------------------------------------------------
