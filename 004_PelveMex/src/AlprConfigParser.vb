' Reads and rewrites plain-text configuration files made of "tag:value" lines, where matching on
' the tag ignores case. Every public call opens the file afresh, walks it line by line and hands
' each line to parseFileLine, which yields a tag, a value and whether the line counts. The integer
' and boolean readers are built on ExtractStringValue. The country list comes instead from the raw
' lines between a start marker line and an end marker line. No state is kept between calls apart
' from the two marker names.
Imports System.IO
Imports System.Text.RegularExpressions

Friend Class AlprConfigParser
    ''' <summary>
    ''' Start and end markers for the country block; each is compared against a whole line, ignoring
    ''' case but not surrounding spaces.
    ''' </summary>
    Private _countryTag() As String = {"BeginCountries", "EndCountries"}

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads every line into memory, then replaces only the first counting line whose tag matches.
    ''' It rewrites the whole file and returns True. If the file is missing or no line matches, it
    ''' returns False and the file is not touched.
    ''' </summary>
    Public Function SetStringValue(config_file As String, param_tag As String,
                                   param_value As String) As Boolean
        Dim tagstr As String = ""
        Dim valuestr As String = ""

        If Not File.Exists(config_file) Then
            Return False
        End If
        ' read the file content line by line:
        Dim fr = New StreamReader(config_file)
        Dim lines As New List(Of String)
        Dim linestr As String = fr.ReadLine()
        While linestr IsNot Nothing
            lines.Add(linestr)
            linestr = fr.ReadLine()
        End While
        fr.Close()

        ' search for parameter
        For i As Integer = 0 To lines.Count - 1
            If parseFileLine(lines(i), tagstr, valuestr) Then
                ' The new line keeps the tag as spelled in the file but drops any spaces around
                ' the colon, e.g. "Port : 80" set to 90 becomes "Port:90".
                If LCase(tagstr) = LCase(param_tag) Then
                    ' substitute
                    lines(i) = String.Format("{0}:{1}", tagstr, param_value)
                    ' Write new content to file:
                    Dim fw As New StreamWriter(config_file)
                    For Each linestr In lines
                        fw.WriteLine(linestr)
                    Next
                    fw.Close()
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the value of the first counting line whose tag matches, or Nothing when the file or
    ''' the tag is missing. A line such as "tag:" yields an empty string, not Nothing.
    ''' </summary>
    Public Function ExtractStringValue(config_file As String,
                                       str_tag As String) As String
        Dim tagstr As String = ""
        Dim valuestr As String = ""

        If Not File.Exists(config_file) Then
            Return Nothing
        End If
        Dim fr = New StreamReader(config_file)
        Dim linestr As String
        linestr = fr.ReadLine()
        While linestr IsNot Nothing
            Dim bret As Boolean
            bret = parseFileLine(linestr, tagstr, valuestr)
            If bret Then
                If LCase(tagstr) = LCase(str_tag) Then
                    fr.Close()
                    Return valuestr
                End If
            End If
            ' read line
            linestr = fr.ReadLine()
        End While

        fr.Close()
        Return Nothing

    End Function

    ''' <summary>
    ''' On any False result int_value is left unchanged. IsNumeric accepts "12.7", which CInt rounds
    ''' to 13, and a numeric value beyond the Integer range makes CInt throw.
    ''' </summary>
    Public Function ExtractIntegerValue(config_file As String, str_tag As String,
                                        ByRef int_value As Integer) As Boolean
        Dim valstr As String = ExtractStringValue(config_file, str_tag)
        If valstr IsNot Nothing AndAlso IsNumeric(valstr) Then
            int_value = CInt(valstr)
            Return True
        End If
        Return False
    End Function

    Public Function ExtractBooleanValue(config_file As String, str_tag As String,
                                        ByRef bool_value As Boolean) As Boolean
        Dim valstr As String = ExtractStringValue(config_file, str_tag)
        If valstr IsNot Nothing Then
            ' Any value other than "true" gives False while the function still returns True, e.g.
            ' "yes" sets bool_value to False.
            bool_value = LCase(valstr).Equals("true")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Collects trimmed lines strictly between the markers, e.g. "BeginCountries", " Spain ",
    ''' "EndCountries" gives ["Spain"]. Without an end marker, every line up to the end of the file
    ''' is taken. It returns Nothing for a missing file and an empty list when there is no start
    ''' marker.
    ''' </summary>
    Public Function ExtractCountriesList(config_file As String) As List(Of String)
        Dim valid_region As Boolean = False
        Dim country_list As New List(Of String)

        If Not File.Exists(config_file) Then
            Return Nothing
        End If

        Dim fr = New StreamReader(config_file)
        Dim linestr As String = fr.ReadLine()
        While linestr IsNot Nothing
            If valid_region Then
                country_list.Add(Trim(linestr))
            End If
            ' check if start block or end block
            valid_region = valid_region Or linestr.ToLower.Equals(_countryTag(0).ToLower)
            linestr = fr.ReadLine()
            ' The end marker is tested on the line just read, before the next pass could add it,
            ' so neither marker line enters the list.
            If valid_region AndAlso linestr IsNot Nothing Then
                valid_region = Not linestr.ToLower.Equals(_countryTag(1).ToLower)
            End If
        End While

        fr.Close()
        Return country_list
    End Function

    Private Function parseFileLine(linestr As String, ByRef tagstr As String,
                                   ByRef valuestr As String) As Boolean
        tagstr = ""
        valuestr = ""
        ' split string in fields:
        Dim fields() As String = Regex.Split(linestr, "\s*:\s*")
        If fields.Length < 2 Then
            Return False
        End If
        If fields.Length >= 2 Then
            tagstr = fields(0)
            valuestr = fields(1)
        End If
        ' for those values > 1 with value containing colon:
        If fields.Length > 2 Then
            For i As Integer = 2 To fields.Length - 1
                valuestr +=
                    String.Format("{0}{1}", ":", fields(i))
            Next
        End If

        ' A tag part containing "#" marks a comment line. The tag and value are still filled in,
        ' but the False result makes callers skip the line.
        Return Not fields(0).Contains("#")

    End Function
End Class
