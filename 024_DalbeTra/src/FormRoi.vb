''' <summary>
''' Lets the user draw, edit and label polygon regions of interest over a single frame grabbed from
''' a video source, working on a private copy of a region collection. Initialize clones the caller's
''' collection; on load that copy is cloned again into the working list, and only the OK button
''' copies the working list back so GetRoi can return it. When the form is shown it grabs one frame,
''' then scales it to the current zoom as the picture box background. Mouse handlers translate
''' screen positions into image coordinates and dispatch on the current operation mode. Painting
''' redraws every region scaled by the zoom factor on top of that background.
''' </summary>
Public Class FormRoi

    ''' <summary>
    ''' Must equal the number of entries in _aZoomValues, because the zoom buttons use it as the
    ''' upper bound for _zoomIndex.
    ''' </summary>
    Private Const NUM_ZOOM_LEVELS As Integer = 12
    Private _aZoomValues As Single() = New Single() {0.1, 0.2, 0.3, 0.4, 0.5, 0.6, 0.7, 0.8, 0.9, 1.0, 1.5, 2.0}

    Enum EnumOperation
        IDLE_OPERATION
        DRAWING_ROI
        MOVE_POINT
        DELETE_ROI
        SET_ROI_ID
    End Enum

    Private _roiDoc As RoiCollection
    ''' <summary>
    ''' Last cursor position in unzoomed image coordinates, shared by every mouse handler and by
    ''' painting.
    ''' </summary>
    Private _xy As Point = New Point(0, 0)
    Private _newRoi As Roi
    ''' <summary>
    ''' Working copy edited by the user; _roiDoc only receives it when OK is pressed.
    ''' </summary>
    Private _roiList As RoiCollection = New RoiCollection()
    Private _operation As EnumOperation
    ''' <summary>
    ''' _selPoint refers to a vertex inside a region, so changing its X and Y moves that vertex in
    ''' place; _selPointOrg is a copy kept for restoring it.
    ''' </summary>
    Private _selPoint As VPoint
    Private _hotPoint As VPoint
    Private _selPointOrg As VPoint
    Private _image As BeldeNix.VxImage = Nothing
    Private _zoom As Single = 1
    Private _panStartPoint As Point = Nothing
    Private _newRoiType As Roi.TypeROI
    ''' <summary>
    ''' Index 3 selects 0.4, and InitializeInternal overwrites the initial _zoom of 1 with that
    ''' value.
    ''' </summary>
    Private _zoomIndex As Integer = 3
    Private _videoDoc As VideoDoc = Nothing

    '--------------------------------------------------------
    Public Sub Initialize(video_doc As VideoDoc, roi_doc As RoiCollection)
        _videoDoc = video_doc
        ' Cloning lets Cancel discard all edits without touching the caller's collection. This
        ' must run before the form loads, because DocToForm clones _roiDoc.
        _roiDoc = roi_doc.Clone()
    End Sub
    '--------------------------------------------------------
    Public Function GetRoi() As RoiCollection
        ' Holds the edited regions only after OK; otherwise it is the clone taken in Initialize.
        Return _roiDoc
    End Function
    '--------------------------------------------------------
    Private Sub FormRoi_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Processes pending messages so the form can paint before the blocking frame capture
        ' starts.
        Application.DoEvents()

        MainForm.ShowBanner("Connecting video to acquire frame. Please wait...")

        _image = capture_frame_from_video()

        MainForm.CloseBanner()

        ' Without a frame there is nothing to draw on, so the form closes immediately.
        If _image Is Nothing Then
            Close()
            Exit Sub
        End If

        DoZoom()


    End Sub
    '--------------------------------------------------------
    Private Function capture_frame_from_video() As BeldeNix.VxImage
        ' A temporary video loop is opened only to take one frame and is shut down afterwards,
        ' whether or not a frame arrived.
        Dim loop_video As VideoLoop = New VideoLoop()
        Dim image As BeldeNix.VxImage = Nothing

        If loop_video.initialize(_videoDoc) Then

            ' Waits one second so the loop has time to deliver a frame before LastFrame is read.
            Threading.Thread.Sleep(1000)

            image = loop_video.LastFrame

            If Not image Is Nothing Then
                ' Marker size is set from the frame height, for example 1080 \ 100 = 10 pixels.
                ' The value is shared, so it also affects hit testing and snapping.
                VPoint.POINT_SIZE = image.Height \ 100
                LabelVideoLive.Text = String.Format("Video Resolution: {0}x{1} pixels", image.Width, image.Height)
            End If
        Else
            MsgBox("Cannot initialize video stream", MsgBoxStyle.Exclamation)
        End If

        loop_video.shutdown()

        Return image

    End Function
    '--------------------------------------------------------
    Private Sub InitializeInternal()

        _operation = EnumOperation.IDLE_OPERATION
        Cursor = Cursors.Default

        _roiList.Clear()

        PanelImage.Cursor = Cursors.Cross

        InitReferences()

        ' Resets the zoom to the default level each time the form loads.
        _zoom = _aZoomValues(_zoomIndex)

        DocToForm()

        DoZoom()

        UpdatePicture()

        UpdateButtonsAndLabels()

    End Sub
    '--------------------------------------------------------
    Private Sub FormRoi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitializeInternal()
    End Sub
    '--------------------------------------------------------
    Private Sub DocToForm()

        'initialize cloned ROIS
        _roiList = _roiDoc.Clone()

        ' Inclusion is the default; only a non-empty list whose first region is an exclusion
        ' switches the radio button.
        RBRoiInclusion.Checked = True

        If _roiList.Count > 0 AndAlso _roiList(0).RoiType = Roi.TypeROI.ROI_EXCLUSION Then
            RBRoiExclusion.Checked = True
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub FormToDoc()

        ' Every region gets the type chosen by the radio buttons. Those buttons are locked while
        ' any region exists, so all regions share one type.
        _roiDoc = _roiList.Clone()

        Dim type_roi As Roi.TypeROI = Roi.TypeROI.ROI_INCLUSION

        If RBRoiExclusion.Checked Then
            type_roi = Roi.TypeROI.ROI_EXCLUSION
        End If

        For Each roi In _roiDoc
            roi.RoiType = type_roi
        Next

    End Sub
    '--------------------------------------------------------
    Private Sub InitReferences()

        _selPoint = Nothing
        _hotPoint = Nothing
        _selPointOrg = Nothing
        _newRoi = Nothing

    End Sub
    '--------------------------------------------------------
    Private Sub UpdateMouseCoordinate(x As Integer, y As Integer)

        ' The position is clamped to the picture box, from 1 to its width or height, so it cannot
        ' leave the image.
        Dim xx As Integer = Math.Max(1, Math.Min(x, PBImageRoi.Width))
        Dim yy As Integer = Math.Max(1, Math.Min(y, PBImageRoi.Height))

        'zoom coordinates
        _xy.X = xx / _zoom
        _xy.Y = yy / _zoom

        LabelMousePosition.Text = String.Format("Cursor: ({0},{1})", _xy.X, _xy.Y)

    End Sub
    '--------------------------------------------------------
    Private Sub AddNewPointToROI()

        If _newRoi Is Nothing Then
            _newRoi = New Roi
        End If

        Dim str_error As String = ""

        ' AddPoint returning False covers two cases: the region has just closed, which IsDone
        ' reports, or the point was rejected with a message in str_error.
        If _newRoi.AddPoint(_xy.X, _xy.Y, str_error) = False Then

            If _newRoi.IsDone Then
                ' A finished region is added and the ID dialog opens at once. Setting the
                ' operation back to idle then clears the drawing references.
                _roiList.Add(_newRoi)
                SetRoiID(_roiList(_roiList.Count - 1))
                CurrentOperation = EnumOperation.IDLE_OPERATION
                _newRoi = Nothing
            Else
                MsgBox(str_error, MsgBoxStyle.Information)
            End If

        End If

        UpdateButtonsAndLabels()

    End Sub
    '--------------------------------------------------------
    Private Sub BeginMovingPointFromPolygon()

        Dim selected_roi As Roi = Nothing

        ' Finds the vertex of any region within POINT_SIZE of the cursor; if none is found, no
        ' drag takes place.
        _selPoint = _roiList.SelectClosestVertex(_xy, VPoint.POINT_SIZE, selected_roi)

        If _selPoint Is Nothing Then
            MsgBox("Please select a point from ROI", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Keeps the vertex's starting position so an invalid move or Escape can put it back.
        _selPointOrg = _selPoint.Clone()

    End Sub
    '--------------------------------------------------------
    Private Sub HighlightPotentialMovingPoint()

        Dim selected_roi As Roi = Nothing

        ' Only records the vertex under the cursor; painting draws it enlarged as a hint.
        _hotPoint = _roiList.SelectClosestVertex(_xy, VPoint.POINT_SIZE, selected_roi)

    End Sub
    '--------------------------------------------------------
    Private Sub HighlighPotentialSelectedRoi()

        Dim selected_roi As Roi = _roiList.SelectByPointInside(_xy)

        ' Leaves at most the region under the cursor selected, and none when the cursor is outside
        ' every region.
        For Each roi As Roi In _roiList
            roi.IsSelected = roi.Equals(selected_roi)
        Next

    End Sub
    '--------------------------------------------------------
    Private Sub MovingPointFromPolygon()

        If _selPoint Is Nothing Then
            Exit Sub
        End If

        ' Writes directly into the region's vertex, so the polygon follows the mouse while the
        ' left button is held.
        _selPoint.X = _xy.X
        _selPoint.Y = _xy.Y

    End Sub
    '--------------------------------------------------------
    Private Sub EndMovingPointFromPolygon()

        Dim str_error As String = ""

        'if changes create error in ROI, put selected point on previous place
        If Not _roiList.Validate(str_error) Then
            MsgBox(str_error, MsgBoxStyle.Information)
            _selPoint.CopyFrom(_selPointOrg)
        Else
            _selPoint = Nothing
            _selPointOrg = Nothing
            UpdateButtonsAndLabels()
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub TestSnapDrawingRoi(p As Point)

        If Not _newRoi Is Nothing Then
            If _newRoi.GetNumPoints > 0 Then
                ' Snap checking starts once the first point exists; painting uses the result to
                ' highlight the first vertex.
                _newRoi.UpdateSnapStatus(p, VPoint.POINT_SIZE)
            End If
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub PictureBoxLightRoi_MouseMove(sender As Object, e As MouseEventArgs) Handles PBImageRoi.MouseMove

        UpdateMouseCoordinate(e.X, e.Y)

        'Update snap drawing
        Select Case _operation
            Case EnumOperation.DRAWING_ROI
                ' Redraws on every move so the line from the last vertex to the cursor follows the
                ' mouse.
                TestSnapDrawingRoi(_xy)
                UpdatePicture()

            Case EnumOperation.MOVE_POINT
                ' Dragging with the left button moves the grabbed vertex; moving without it only
                ' updates the hover highlight.
                If e.Button = MouseButtons.Left Then
                    MovingPointFromPolygon()
                Else
                    HighlightPotentialMovingPoint()
                End If

                UpdatePicture()

            Case EnumOperation.DELETE_ROI, EnumOperation.SET_ROI_ID
                HighlighPotentialSelectedRoi()
                UpdatePicture()

        End Select

        If e.Button = MouseButtons.Right Then

            ' Right-drag panning: the offset from the press point is added to the current scroll.
            ' AutoScrollPosition reads back negative values but must be set with positive ones,
            ' hence the subtraction. For example, start 100, mouse at 80 and scroll reading -50
            ' give 20 + 50 = 70.
            Dim dx As Integer = _panStartPoint.X - e.X
            Dim dy As Integer = _panStartPoint.Y - e.Y
            Dim x As Integer = dx - Me.PanelImage.AutoScrollPosition.X
            Dim y As Integer = dy - Me.PanelImage.AutoScrollPosition.Y

            Me.PanelImage.AutoScrollPosition = New Point(x, y)
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub PictureBoxLightRoi_MouseDown(sender As Object, e As MouseEventArgs) Handles PBImageRoi.MouseDown

        UpdateMouseCoordinate(e.X, e.Y)

        If e.Button = MouseButtons.Left Then

            Select Case _operation
                Case EnumOperation.DRAWING_ROI
                    ' Left clicks act on the current mode; in idle mode they do nothing but
                    ' repaint.
                    AddNewPointToROI()

                Case EnumOperation.MOVE_POINT
                    BeginMovingPointFromPolygon()

                Case EnumOperation.DELETE_ROI
                    DeleteROI()

                Case EnumOperation.SET_ROI_ID
                    SetRoiID(Nothing)

            End Select

        End If

        If e.Button = MouseButtons.Right Then
            PanelImage.Cursor = Cursors.Hand

            ' Records the anchor that MouseMove measures the pan offset from.
            _panStartPoint = New Point(e.X, e.Y)
        End If

        UpdatePicture()

    End Sub
    '--------------------------------------------------------
    Private Sub PictureBoxLightRoi_MouseUp(sender As Object, e As MouseEventArgs) Handles PBImageRoi.MouseUp

        UpdateMouseCoordinate(e.X, e.Y)

        If e.Button = MouseButtons.Left Then

            Select Case _operation
                Case EnumOperation.MOVE_POINT
                    ' Releasing the left button ends the drag and runs validation.
                    EndMovingPointFromPolygon()
                    UpdatePicture()

            End Select

        End If

        If e.Button = MouseButtons.Right Then
            PanelImage.Cursor = Cursors.Cross
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub DrawPoint(gr As Graphics, pencil As Pen, p As VPoint, point_size As Integer)

        If p Is Nothing Then
            Exit Sub
        End If

        ' Draws a square of side point_size centred on the point, using integer halving.
        gr.DrawRectangle(pencil, p.X - point_size \ 2,
                   p.Y - point_size \ 2,
                   point_size, point_size)

    End Sub
    '--------------------------------------------------------
    Private Sub DrawText(gr As Graphics, str_text As String, pol As VPolygon, text_color As Brush)

        Dim font_size As Integer = 18
        ' The box values are scaled by the zoom. The code treats indexes 0 and 1 as the left and
        ' top edges and 3 as the bottom.
        Dim bbox_roi As Integer() = pol.GetBoundingBox()

        Dim bbox_roi_z As Single() = New Single(4) {}

        For index As Integer = 0 To 3
            bbox_roi_z(index) = bbox_roi(index) * _zoom
        Next

        ' The text is placed one font size to the right of the left edge and centred vertically.
        ' For example, a box of 10,20,110,120 at zoom 1 gives a position of (28, 61).
        Dim pos As PointF = New PointF(bbox_roi_z(0) + font_size, bbox_roi_z(1) + 0.5F * (bbox_roi_z(3) - bbox_roi_z(1) - font_size))
        Dim iPt As Font = New Font(New FontFamily("Arial"), font_size, GraphicsUnit.Pixel)

        gr.DrawString(str_text, iPt, text_color, pos)
        iPt.Dispose()

    End Sub
    '--------------------------------------------------------
    Private Sub DrawPolygon(gr As Graphics, pencil As Pen, pol As VPolygon, is_drawing As Boolean, mouse_wpos As Point)

        ' Works on a clone so scaling by the zoom changes only the drawn coordinates, never the
        ' stored ones.
        Dim list_pts As List(Of VPoint) = CType(pol.Clone(), VPolygon).PointsList

        For Each point In list_pts
            point.X = point.X * _zoom
            point.Y = point.Y * _zoom
        Next

        For index As Integer = 1 To list_pts.Count - 1
            gr.DrawLine(pencil,
                    list_pts(index - 1).PointValue,
                    list_pts(index).PointValue)
        Next

        ' A finished polygon is closed back to its first vertex; one still being drawn gets a
        ' trailing line to the mouse instead.
        If Not is_drawing Then
            gr.DrawLine(pencil,
                    list_pts(list_pts.Count - 1).PointValue,
                    list_pts(0).PointValue)
        Else
            gr.DrawLine(pencil,
                    list_pts(list_pts.Count - 1).PointValue,
                    mouse_wpos)
        End If

        For index As Integer = 0 To list_pts.Count - 1
            ' Vertex markers use the unscaled POINT_SIZE, so they stay the same size at any zoom.
            DrawPoint(gr, pencil, list_pts(index), VPoint.POINT_SIZE)
        Next

    End Sub
    '--------------------------------------------------------
    Private Sub DrawRoi(gr As Graphics, vRoi As Roi, is_drawing As Boolean, roiType As Roi.TypeROI, mouse_wpos As Point)

        ' Returns early for an empty region, so DrawPolygon always gets at least one point to
        ' index.
        If vRoi Is Nothing OrElse vRoi.GetNumPoints = 0 Then
            Exit Sub
        End If

        Dim pencil_color = FuncsGlobal._liteProperties._colorRoiInclusion

        If roiType = Roi.TypeROI.ROI_EXCLUSION Then
            pencil_color = FuncsGlobal._liteProperties._colorRoiExclusion
        End If

        Dim pencil As Pen = New Pen(pencil_color, 2)

        ' The selection colour replaces the type colour, so selected regions stand out in any
        ' mode.
        If vRoi.IsSelected Then
            pencil.Color = FuncsGlobal._liteProperties._colorRoiSelected
        End If

        ' The mouse position arrives in image coordinates and is scaled here to match the zoomed
        ' polygon.
        DrawPolygon(gr, pencil, vRoi, is_drawing, New Point(mouse_wpos.X * _zoom, mouse_wpos.Y * _zoom))

        ' Enlarges the first vertex while snapping is active, marking where a click would close
        ' the polygon.
        If vRoi.Snapping And vRoi.GetNumPoints > 0 Then

            pencil.Color = FuncsGlobal._liteProperties._colorSnapPoint
            DrawPoint(gr, pencil,
                      New VPoint(_zoom * vRoi.PointsList(0).X, _zoom * vRoi.PointsList(0).Y),
                      2 * VPoint.POINT_SIZE)

        End If

        ' The hover vertex is drawn once for every region being painted, not just for the region
        ' it belongs to.
        If Not _hotPoint Is Nothing Then
            pencil.Color = FuncsGlobal._liteProperties._colorSnapPoint
            DrawPoint(gr, pencil,
                      New VPoint(_zoom * _hotPoint.X, _zoom * _hotPoint.Y),
                      2 * VPoint.POINT_SIZE)

        End If

        If vRoi.RoiID <> "" Then

            ' The label takes the pen's final colour, which may be the selection or snap colour
            ' set above.
            Dim new_color As Brush = New SolidBrush(pencil.Color)
            DrawText(gr, "ID: " & vRoi.RoiID, vRoi, new_color)
            new_color.Dispose()

        End If

        pencil.Dispose()

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonReset_Click(sender As Object, e As EventArgs) Handles ButtonReset.Click
        ' Clears only the working list; the caller's data changes only if OK is then pressed.
        _roiList.Clear()
        UpdatePicture()
        UpdateButtonsAndLabels()
    End Sub
    '--------------------------------------------------------
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
    '--------------------------------------------------------
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

        FormToDoc()

        ' Writes the working list back before closing, so GetRoi returns the edits.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonAddRoi_Click(sender As Object, e As EventArgs) Handles ButtonAddRoi.Click
        CurrentOperation = EnumOperation.DRAWING_ROI
    End Sub
    '--------------------------------------------------------
    Private Sub ButtonDeleteROI_Click(sender As Object, e As EventArgs) Handles ButtonDeleteROI.Click
        CurrentOperation = EnumOperation.DELETE_ROI
    End Sub
    '--------------------------------------------------------
    Private Sub DeleteROI()

        ' Deletes the region containing the click, after a confirmation prompt.
        Dim roi As Roi = _roiList.SelectByPointInside(_xy)

        If roi Is Nothing Then
            MsgBox("Please select a valid ROI", MsgBoxStyle.Information)
            Exit Sub
        End If

        If vbYes = MsgBox("Remove ROI... Are you sure?", MsgBoxStyle.YesNo) Then
            _roiList.Remove(roi)
            UpdatePicture()
            UpdateButtonsAndLabels()
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonEditRoi_Click(sender As Object, e As EventArgs) Handles ButtonEditRoi.Click
        CurrentOperation = EnumOperation.SET_ROI_ID
    End Sub
    '--------------------------------------------------------
    Private Sub SetRoiID(selected_roi As Roi)

        'no defined ROI
        If selected_roi Is Nothing Then
            ' A null argument means a mouse click, so the region under the cursor is used;
            ' AddNewPointToROI passes the region it just added instead.
            selected_roi = _roiList.SelectByPointInside(_xy)
        End If

        If selected_roi Is Nothing Then
            MsgBox("Please select a valid ROI", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim form As FormRoiID = New FormRoiID()
        ' The dialog receives the whole list as well as the target region.
        form.Initialize(_roiList, selected_roi)

        If form.ShowDialog(Me) = DialogResult.OK Then
            UpdatePicture()
            UpdateButtonsAndLabels()
        End If

        form.Dispose()

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonMovePoints_Click(sender As Object, e As EventArgs) Handles ButtonMovePoints.Click
        CurrentOperation = EnumOperation.MOVE_POINT
        UpdatePicture()
    End Sub
    '--------------------------------------------------------
    Private Sub PictureBoxLightRoi_Paint(sender As Object, e As PaintEventArgs) Handles PBImageRoi.Paint

        ' The form's own paint handling runs first, then the regions are drawn over the zoomed
        ' background image.
        MyBase.OnPaint(e)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        For Each roi As Roi In _roiList
            DrawRoi(e.Graphics, roi, False, roi.RoiType, _xy)
        Next

        'show roi drawing
        Dim roi_draw_type As Roi.TypeROI = Roi.TypeROI.ROI_INCLUSION

        ' A region in progress takes its colour from the radio buttons, while finished regions use
        ' their stored type.
        If RBRoiExclusion.Checked Then
            roi_draw_type = Roi.TypeROI.ROI_EXCLUSION
        End If

        If _operation = EnumOperation.DRAWING_ROI Then
            DrawRoi(e.Graphics, _newRoi, True, roi_draw_type, _xy)
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub UpdatePicture()
        ' Only invalidates, so the redraw happens in the next Paint event and several calls in one
        ' handler collapse into one repaint.
        PBImageRoi.Invalidate()
    End Sub
    '--------------------------------------------------------
    Private Property CurrentOperation As EnumOperation
        Get
            Return _operation
        End Get
        Set(value As EnumOperation)
            ' Changing the mode always drops any half-drawn region, drag or hover reference and
            ' clears the selection highlight.
            _operation = value
            InitReferences()
            _roiList.ClearSelection()
        End Set
    End Property
    '--------------------------------------------------------
    Private Sub CancelOperation()

        Select Case _operation
            Case EnumOperation.DRAWING_ROI
                _newRoi = Nothing

            Case EnumOperation.MOVE_POINT
                If Not _selPoint Is Nothing Then
                    ' Puts a dragged vertex back at its starting position before leaving move
                    ' mode.
                    _selPoint.CopyFrom(_selPointOrg)
                End If

        End Select

        CurrentOperation = EnumOperation.IDLE_OPERATION

        UpdatePicture()
        UpdateButtonsAndLabels()

    End Sub
    '--------------------------------------------------------
    Private Sub DoZoom()

        If _image Is Nothing Then
            Return
        End If

        ' Rebuilds the scaled background from the captured frame, for example 1920x1080 at 0.4
        ' becomes 768x432. Resizing the picture box lets the panel scroll over the larger image.
        Dim bmp As Bitmap = _image.CreateBitmapWrapper()
        Dim new_bmp As Bitmap = New Bitmap(_zoom * bmp.Width, _zoom * bmp.Height, bmp.PixelFormat)
        Dim g As Graphics = Graphics.FromImage(new_bmp)

        g.DrawImage(bmp, New Rectangle(Point.Empty, new_bmp.Size))

        ' The previous background is swapped out before disposal, so the picture box never holds a
        ' disposed image.
        Dim old_bmp As Image = PBImageRoi.BackgroundImage
        PBImageRoi.BackgroundImage = new_bmp
        If old_bmp IsNot Nothing Then old_bmp.Dispose()
        PBImageRoi.Width = new_bmp.Width
        PBImageRoi.Height = new_bmp.Height

        g.Dispose()
        bmp.Dispose()

        UpdatePicture()
        UpdateButtonsAndLabels()

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonZoomIn_Click(sender As Object, e As EventArgs) Handles ButtonZoomIn.Click

        ' Stops at the last level, 2.0x; zoom out likewise stops at index 0, 0.1x.
        If _zoomIndex >= NUM_ZOOM_LEVELS - 1 Then
            Return
        End If

        _zoomIndex += 1
        _zoom = _aZoomValues(_zoomIndex)

        DoZoom()

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonZoomOut_Click(sender As Object, e As EventArgs) Handles ButtonZoomOut.Click

        If _zoomIndex <= 0 Then
            Return
        End If

        _zoomIndex -= 1
        _zoom = _aZoomValues(_zoomIndex)

        DoZoom()

    End Sub
    '--------------------------------------------------------
    Private Sub FormRoi_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress

        ' Escape cancels the current operation and returns to idle mode.
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            CancelOperation()
            Exit Sub
        End If

    End Sub
    '--------------------------------------------------------
    Private Sub UpdateButtonsAndLabels()

        ' Editing buttons work only when regions exist; the type radio buttons are available only
        ' while the list is empty.
        ButtonDeleteROI.Enabled = _roiList.Count > 0
        ButtonEditRoi.Enabled = _roiList.Count > 0
        ButtonReset.Enabled = _roiList.Count > 0
        ButtonMovePoints.Enabled = _roiList.Count > 0

        RBRoiExclusion.Enabled = _roiList.Count = 0
        RBRoiInclusion.Enabled = _roiList.Count = 0

        LabelZoomLevel.Text = String.Format("Zoom {0:0.00}X", _zoom)

    End Sub
    '--------------------------------------------------------
    Private Sub ButtonRoiColors_Click(sender As Object, e As EventArgs) Handles ButtonRoiColors.Click
        Dim form As FormRoiColors = New FormRoiColors()
        form.ShowDialog(Me)
        form.Dispose()
        ' Rebuilding the view repaints the regions with any colours changed in the dialog.
        DoZoom()
    End Sub

End Class
