' Reads camera and video-file settings from a text config file whose path is passed as video_cfg,
' and turns them into VideoSourceData objects; it can also build one object from explicit
' arguments. Each tag is looked up by rescanning the file. The values of a tag that appears
' several times are joined with ";" and then split again, so entry n of every tag describes source
' n. Two layouts are supported. In the 3.0 layout, uEye and Basler cameras have separate id tags.
' In the 3.5 layout, one videocameraid tag serves every source kind.
' VideoManager.CreateVideoDataObject tries the 3.0 reader first and falls back to the 3.5 reader
' only when the first returns Nothing.
Imports TorneRo
Imports SollaRix
Imports ZalvinorVcnGrabber.VideoData
Public Class VideoSourceBuilder

    ''' <summary>
    ''' Creates video source data based on version 3.0
    ''' </summary>
    Public Function create_video_data_object30(video_cfg As String, ByRef err_desc As String) As VideoSourceData()
        Dim ptag() As String = {"videosource",
                "videofilename",
                "videoframegrabberfile",
                "videoueyecameraid",
                "videobasleracecameraid",
                "cameraip_address",
                "cameraip_fps",
                "cameraip_width",
                "cameraip_height",
                "cameraip_portnumber",
                "cameraip_user",
                "cameraip_password",
                "cameraip_streamprotocol",
                "cameraip_codecchannel",
                "videoalpr"}
        ' xdims ends up as the number of sources, which is the shared count of ";"-separated
        ' values per tag. For example, two lines "cameraip_fps : 10" and "cameraip_fps : 25" give
        ' "10;25", so xdims is 2.
        Dim xdims As Integer = 0
        Dim ptagval() As String = Nothing
        Dim cfg_line As String = Nothing
        ' This probe only asks whether any known tag exists at all. A missing file, or one with
        ' none of these tags, leaves cfg_line Nothing.
        For Each tagstr In ptag
            cfg_line = Me.ExtractTagFromCfgFile(video_cfg, tagstr)
            If (Not cfg_line Is Nothing) Then
                Exit For
            End If
        Next
        If (cfg_line Is Nothing) Then
            ' An empty err_desc with Nothing marks "no recognised content" rather than a malformed
            ' file. A 3.5 file also fails the 3.0 reader here or in the next loop because
            ' videoueyecameraid is absent, which is what lets the caller's fallback to the 3.5
            ' reader run.
            err_desc = ""
            Return Nothing
        End If

        Dim xdims_prev As Integer = 0
        ' Every tag in ptag is mandatory, even ones the chosen source kind never reads, such as
        ' videofilename for an IP camera.
        For Each tagstr In ptag
            cfg_line = ExtractTagFromCfgFile(video_cfg, tagstr)
            If (cfg_line Is Nothing) Then
                err_desc = String.Format("Cannot find tag '{0}' from file '{1}'", tagstr, video_cfg)
                Return Nothing
            End If
            ptagval = Split(ExtractTagFromCfgFile(video_cfg, tagstr), ";")
            xdims = ptagval.Length
            ' If fps is "10;25" but cameraip_user appears once, the counts are 2 and 1, so the
            ' reader stops with the "Cannot find tag" message naming cameraip_user. A value that
            ' itself contains ";" shifts the count in the same way.
            If ((xdims_prev > 0) And (xdims <> xdims_prev)) Then
                err_desc = String.Format("Cannot find tag '{0}' from file '{1}'", tagstr, video_cfg)
                Return Nothing
            End If
            xdims_prev = xdims
        Next
        ' Split never returns an empty array for a found tag, so xdims is at least 1 here. Each
        ' hashtable maps every tag name to that source's own value string.
        Dim hartagval(0 To xdims - 1) As Hashtable
        For nn As Integer = 0 To xdims - 1
            hartagval(nn) = New Hashtable
            For Each tagstr In ptag
                ptagval = Split(ExtractTagFromCfgFile(video_cfg, tagstr), ";")
                ' Indexing by nn is in range because the loop above proved that all tags have
                ' exactly xdims entries. Tag names in ptag are distinct, so Add never meets a
                ' duplicate key.
                hartagval(nn).Add(tagstr, ptagval(nn))
            Next
        Next
        Dim videodata_list(xdims - 1) As VideoSourceData

        For x As Integer = 0 To xdims - 1
            Dim sType As EnumSourceType? = Nothing
            ' The lookup against VideoSourceData.VideoSourceDescriptors ignores case.
            ' SingleOrDefault throws if two descriptors share the same description, and gives
            ' Nothing if none matches.
            Dim source_desc As String = CStr(hartagval(x)("videosource"))
            'search the corresponding Running Descriptor
            Dim descriptor = VideoSourceData.VideoSourceDescriptors.
                                Where(Function(w) w.Description.Equals(source_desc, StringComparison.InvariantCultureIgnoreCase)).SingleOrDefault()

            sType = descriptor?.SourceType

            'check if source type is valid
            If sType Is Nothing Then
                err_desc = "Invalid value found at 'videsource' tag"
                ' One unknown source description rejects the whole file, including sources already
                ' built for earlier indexes.
                Return Nothing
            End If

            Select Case sType.Value
                Case EnumSourceType.VIDEO_FILE
                    videodata_list(x) = New VideoData.VideoFileData(CStr(hartagval(x)("videofilename")))
                Case EnumSourceType.CAMERA_UEYE
                    videodata_list(x) = New VideoData.CameraUEyeData(CStr(hartagval(x)("videoueyecameraid")))
                Case EnumSourceType.CAMERA_BASLER_ACE
                    videodata_list(x) = New VideoData.CameraBaslerAceData(CStr(hartagval(x)("videobasleracecameraid")))
                Case EnumSourceType.VMS_VCN
                    Dim vcn_data As New VcnSourceData()
                    vcn_data.CameraId = CStr(hartagval(x)("videoueyecameraid"))
                    ' Hashtable values are strings that are converted on assignment. A non-numeric
                    ' entry therefore throws instead of setting err_desc. Port goes through CUInt,
                    ' so a negative port also throws.
                    vcn_data.FPS = hartagval(x)("cameraip_fps")
                    vcn_data.IP = CStr(hartagval(x)("cameraip_address"))
                    vcn_data.Port = CUInt(hartagval(x)("cameraip_portnumber"))
                    vcn_data.User = CStr(hartagval(x)("cameraip_user"))
                    vcn_data.Password = CStr(hartagval(x)("cameraip_password"))
                    videodata_list(x) = vcn_data
                ' Every source type not handled above, which covers all IP camera brands, becomes
                ' CameraIPData with the descriptor's type and the parsed protocol.
                Case Else
                    'check stream protocol
                    Dim vProt As EnumStreamProtocol
                    Select Case CStr(hartagval(x)("cameraip_streamprotocol"))
                        ' Only exactly "RTSP" or "rtsp" is recognised. Any other spelling, such as
                        ' "Rtsp", becomes OTHER.
                        Case "RTSP", "rtsp"
                            vProt = EnumStreamProtocol.STREAM_RTSP
                        Case Else
                            vProt = EnumStreamProtocol.OTHER
                    End Select
                    Dim v As New VideoData.CameraIPData(sType, vProt)

                    v.ResolutionWidth = hartagval(x)("cameraip_width")
                    v.ResolutionHeight = hartagval(x)("cameraip_height")
                    v.FPS = hartagval(x)("cameraip_fps")
                    v.IP = CStr(hartagval(x)("cameraip_address"))
                    v.Port = hartagval(x)("cameraip_portnumber")
                    v.User = CStr(hartagval(x)("cameraip_user"))
                    v.Password = CStr(hartagval(x)("cameraip_password"))
                    v.CodecChannel = hartagval(x)("cameraip_codecchannel")
                    videodata_list(x) = v
            End Select
            ' The alpr flag is set after the Select, so it applies to every kind of source. The
            ' string must convert to Boolean, for example "True" or "false".
            videodata_list(x).IsAlpr = hartagval(x)("videoalpr")
        Next

        Return videodata_list

    End Function

    ''' <summary>
    ''' Creates video source data based on version 3.5
    ''' </summary>
    Public Function create_video_data_object35(video_cfg As String, ByRef err_desc As String) As VideoSourceData()
        ' This tag list matches the 3.0 one except that videocameraid replaces the uEye and Basler
        ' id tags. Everything up to the descriptor lookup behaves the same way.
        Dim ptag() As String = {"videosource",
                "videofilename",
                "videocameraid",
                "cameraip_address",
                "cameraip_fps",
                "cameraip_width",
                "cameraip_height",
                "cameraip_portnumber",
                "cameraip_user",
                "cameraip_password",
                "cameraip_streamprotocol",
                "cameraip_codecchannel",
                "videoalpr"}
        Dim xdims As Integer = 0
        Dim ptagval() As String = Nothing
        Dim cfg_line As String = Nothing
        For Each tagstr In ptag
            cfg_line = Me.ExtractTagFromCfgFile(video_cfg, tagstr)
            If (Not cfg_line Is Nothing) Then
                Exit For
            End If
        Next
        If (cfg_line Is Nothing) Then
            err_desc = ""
            Return Nothing
        End If

        Dim xdims_prev As Integer = 0
        For Each tagstr In ptag
            cfg_line = ExtractTagFromCfgFile(video_cfg, tagstr)
            If (cfg_line Is Nothing) Then
                err_desc = String.Format("Cannot find tag '{0}' from file '{1}'", tagstr, video_cfg)
                Return Nothing
            End If
            ptagval = Split(ExtractTagFromCfgFile(video_cfg, tagstr), ";")
            xdims = ptagval.Length
            If ((xdims_prev > 0) And (xdims <> xdims_prev)) Then
                err_desc = String.Format("Cannot find tag '{0}' from file '{1}'", tagstr, video_cfg)
                Return Nothing
            End If
            xdims_prev = xdims
        Next
        Dim hartagval(0 To xdims - 1) As Hashtable
        For nn As Integer = 0 To xdims - 1
            hartagval(nn) = New Hashtable
            For Each tagstr In ptag
                ptagval = Split(ExtractTagFromCfgFile(video_cfg, tagstr), ";")
                hartagval(nn).Add(tagstr, ptagval(nn))
            Next
        Next
        Dim videodata_list(xdims - 1) As VideoSourceData

        For x As Integer = 0 To xdims - 1

            Dim sType As EnumSourceType? = Nothing
            Dim source_desc As String = CStr(hartagval(x)("videosource"))
            'search the corresponding Running Descriptor
            Dim descriptor = VideoSourceData.VideoSourceDescriptors.
                                    Where(Function(w) w.Description.Equals(source_desc, StringComparison.InvariantCultureIgnoreCase)).SingleOrDefault()

            sType = descriptor?.SourceType

            'check if source type is valid
            If sType Is Nothing Then
                err_desc = "Invalid value found at 'videsource' tag"
                Return Nothing
            End If

            Select Case sType.Value
                Case EnumSourceType.VIDEO_FILE
                    videodata_list(x) = New VideoData.VideoFileData(CStr(hartagval(x)("videofilename")))
                Case EnumSourceType.CAMERA_UEYE
                    ' uEye, Basler and VCN sources all read their id from the single videocameraid
                    ' tag.
                    videodata_list(x) = New VideoData.CameraUEyeData(CStr(hartagval(x)("videocameraid")))
                Case EnumSourceType.CAMERA_BASLER_ACE
                    videodata_list(x) = New VideoData.CameraBaslerAceData(CStr(hartagval(x)("videocameraid")))
                Case EnumSourceType.VMS_VCN
                    Dim vcn_data As New VcnSourceData()
                    vcn_data.CameraId = CStr(hartagval(x)("videocameraid"))
                    vcn_data.FPS = hartagval(x)("cameraip_fps")
                    vcn_data.IP = CStr(hartagval(x)("cameraip_address"))
                    vcn_data.Port = CUInt(hartagval(x)("cameraip_portnumber"))
                    vcn_data.User = CStr(hartagval(x)("cameraip_user"))
                    vcn_data.Password = CStr(hartagval(x)("cameraip_password"))
                    videodata_list(x) = vcn_data
                Case Else
                    'check stream protocol
                    Dim vProt As EnumStreamProtocol
                    ' Unlike the 3.0 reader, the value is upper-cased first, so "Rtsp" or "rTsP"
                    ' also maps to STREAM_RTSP.
                    Select Case UCase(CStr(hartagval(x)("cameraip_streamprotocol")))
                        Case "RTSP"
                            vProt = EnumStreamProtocol.STREAM_RTSP
                        Case Else
                            vProt = EnumStreamProtocol.OTHER
                    End Select

                    Dim v As New VideoData.CameraIPData(sType, vProt)

                    v.ResolutionWidth = hartagval(x)("cameraip_width")
                    v.ResolutionHeight = hartagval(x)("cameraip_height")
                    v.FPS = hartagval(x)("cameraip_fps")
                    v.IP = CStr(hartagval(x)("cameraip_address"))
                    v.Port = hartagval(x)("cameraip_portnumber")
                    v.User = CStr(hartagval(x)("cameraip_user"))
                    v.Password = CStr(hartagval(x)("cameraip_password"))
                    v.CodecChannel = hartagval(x)("cameraip_codecchannel")
                    videodata_list(x) = v

            End Select

            videodata_list(x).IsAlpr = hartagval(x)("videoalpr")

        Next

        Return videodata_list

    End Function

    ''' <summary>
    ''' Creates a video stream structure. This data can be used to create a _video object
    ''' </summary>
    ''' <param name="videosource">Type of source: CAMERA, ISS</param>
    ''' <param name="videofilename">Filename of the file (in case of VIDEOSOURCE source)</param>
    ''' <param name="videocameraid">Camera ID, unique. It identifies the camera for the software</param>
    ''' <param name="cameraip_address">Ip address of the IP cam (in case of CAMERA source)</param>
    ''' <param name="cameraip_portnumber">Ip port of the IP cam</param>
    ''' <param name="cameraip_user">User to access a password protected Ip cam</param>
    ''' <param name="cameraip_password">Password to access a password protected Ip cam</param>
    ''' <returns>VideoStreamData object, it should be passed to the Video object to configure it</returns>
    Public Function create_video_data_from_params(videosource As EnumSourceType, videofilename As String,
                                                  videocameraid As String,
                                                  cameraip_address As String,
                                                  cameraip_fps As Integer,
                                                  cameraip_width As Integer, cameraip_height As Integer,
                                                  cameraip_portnumber As Integer, cameraip_user As String, cameraip_password As String,
                                                  cameraip_streamprotocol As EnumStreamProtocol,
                                                  cameraip_codecchannel As Integer,
                                                  videoalpr As Boolean) As VideoSourceData

        Dim source_data As VideoSourceData = Nothing

        ' A file source uses only videofilename, and uEye or Basler use only videocameraid. VCN
        ' ignores width, height, protocol and codec channel. Any other type, including values
        ' these readers would never produce, falls into the CameraIPData branch.
        Select Case videosource
            Case EnumSourceType.VIDEO_FILE
                source_data = New VideoData.VideoFileData(videofilename)
            Case EnumSourceType.CAMERA_UEYE
                source_data = New VideoData.CameraUEyeData(videocameraid)
            Case EnumSourceType.CAMERA_BASLER_ACE
                source_data = New VideoData.CameraBaslerAceData(videocameraid)
            Case EnumSourceType.VMS_VCN
                Dim v As New VcnSourceData()

                v.FPS = cameraip_fps
                v.IP = cameraip_address
                v.Port = cameraip_portnumber
                v.User = cameraip_user
                v.Password = cameraip_password
                v.CameraId = videocameraid

                source_data = v
            Case Else
                ' The protocol is taken as given here, with no string parsing, unlike the file
                ' readers.
                Dim v As New VideoData.CameraIPData(videosource, cameraip_streamprotocol)

                v.ResolutionWidth = cameraip_width
                v.ResolutionHeight = cameraip_height
                v.FPS = cameraip_fps
                v.IP = cameraip_address
                v.Port = cameraip_portnumber
                v.User = cameraip_user
                v.Password = cameraip_password
                v.CodecChannel = cameraip_codecchannel
                source_data = v
        End Select

        ' The alpr flag is applied to whichever object the Select built.
        If Not source_data Is Nothing Then source_data.IsAlpr = videoalpr

        Return source_data
    End Function

    Private Function ExtractTagFromCfgFile(ByVal config_file As String, ByVal str_tag As String) As String
        Dim tagstr As String = ""
        Dim valuestr As String = ""
        Dim config_str As String = ""
        Dim tagfound As Integer = 0
        ' A missing file yields Nothing for every tag, which the readers cannot tell apart from a
        ' file that lacks the tag.
        If (Not IO.File.Exists(config_file)) Then
            Return Nothing

        End If
        ' The whole file is reread on every call. One 3.0 or 3.5 parse therefore opens it many
        ' times: once per tag in each counting pass, and once per tag per source when filling the
        ' hashtables.
        Dim iop As IO.StreamReader = New IO.StreamReader(config_file)
        Dim linestr As String = iop.ReadLine
        Do While (Not linestr Is Nothing)
            If (Me.parseFileLine(linestr, tagstr, valuestr)) Then
                ' Tags are compared without regard to case. Repeats are kept in file order, and
                ' that order decides which source each value belongs to.
                If (LCase(tagstr) = LCase(str_tag)) Then
                    tagfound += 1
                    If (tagfound = 1) Then
                        config_str = valuestr
                    Else
                        ' An empty value still counts as found. For example, "videofilename :"
                        ' contributes an empty string and still adds one entry to the count.
                        config_str = config_str & ";" & valuestr
                    End If

                End If

            End If
            linestr = iop.ReadLine
        Loop
        iop.Close()
        If (tagfound > 0) Then
            Return config_str
        Else
            Return Nothing
        End If

    End Function

    Private Function parseFileLine(ByVal linestr As String, ByRef tagstr As String, ByRef valuestr As String) As Boolean
        tagstr = ""
        valuestr = ""
        ' The split consumes any spaces around each colon. "videofilename : C:\clips\a.mp4"
        ' becomes "videofilename", "C" and "\clips\a.mp4", and the loop below rejoins the last two
        ' as "C:\clips\a.mp4".
        Dim atag() As String = System.Text.RegularExpressions.Regex.Split(linestr, "\s*:\s*")
        ' A line with no colon is not a tag line and is skipped.
        If (atag.Length < 2) Then
            Return False

        End If
        If (atag.Length >= 2) Then
            tagstr = atag(0)
            valuestr = atag(1)
        End If
        If (atag.Length > 2) Then
            For x As Integer = 2 To atag.Length - 1
                valuestr = valuestr & ":" & atag(x)
            Next
        End If
        ' Any "#" in the tag part, not just at its start, makes the line a comment. A "#" after
        ' the first colon stays in the value.
        If (atag(0).Contains("#")) Then
            Return False
        Else
            Return True

        End If

    End Function

End Class
