Imports Xunit

''' <summary>The regions of interest, drawn with the mouse handlers of FormRoi at its first zoom (0.4).</summary>
Public Class RoiTests

    Private Shared Sub Mouse(form As FormRoi, handler As String, x As Integer, y As Integer)
        Ui.Call(form, "PictureBoxLightRoi_" & handler, Nothing, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Private Shared Function Points(roi As Roi) As Point()
        Return roi.PointsList.Select(Function(p) New Point(CInt(p.X), CInt(p.Y))).ToArray()
    End Function

    <Fact>
    Public Sub RoisAreDrawnMovedAndDeletedWithoutCrossingThemselves()
        Using dialogs As New Dialogs(DialogResult.Yes, Sub(d)
                                                           Ui.Type(d, "TBRoiID", "3")
                                                           Ui.Click(d, "ButtonOk_Click")
                                                       End Sub), form As New FormRoi()
            form.Initialize(New VideoDoc(VideoDoc.EnumVideoContext.VIDEO_ALPR, True), New RoiCollection())
            Ui.Click(form, "FormRoi_Load")
            Dim rois = CType(Ui.Get(form, "_roiList"), RoiCollection)
            Ui.Click(form, "ButtonAddRoi_Click")
            For Each p In {New Point(10, 10), New Point(90, 10), New Point(90, 90), New Point(50, 1), New Point(10, 90)}
                Mouse(form, "MouseDown", p.X, p.Y)
            Next
            Assert.Equal({"Invalid intersection find in polygon"}, dialogs.Messages)
            Mouse(form, "MouseMove", 10, 10)
            Mouse(form, "MouseDown", 10, 10)
            Assert.Equal("3", rois.Single().RoiID)
            Assert.Equal({New Point(25, 25), New Point(225, 25), New Point(225, 225), New Point(25, 225)}, Points(rois(0)))

            Ui.Click(form, "ButtonMovePoints_Click")
            Mouse(form, "MouseDown", 90, 90)
            Mouse(form, "MouseMove", 70, 70)
            Mouse(form, "MouseUp", 70, 70)
            Mouse(form, "MouseDown", 90, 10)
            Mouse(form, "MouseMove", 40, 120)
            Mouse(form, "MouseUp", 40, 120)
            Assert.Equal("Invalid intersection found in polygon", dialogs.Messages.Last())
            Assert.Equal({New Point(25, 25), New Point(225, 25), New Point(175, 175), New Point(25, 225)}, Points(rois(0)))

            Ui.Click(form, "ButtonDeleteROI_Click")
            Mouse(form, "MouseDown", 150, 120)
            Assert.Equal("Please select a valid ROI", dialogs.Messages.Last())
            Mouse(form, "MouseDown", 40, 40)
            Assert.Equal("Remove ROI... Are you sure?", dialogs.Messages.Last())
            Assert.Empty(rois)
        End Using
    End Sub

    <Fact>
    Public Sub RoiIdIsAPositiveNumberThatNoOtherRoiHas()
        Dim rois As New RoiCollection() From {New Roi() With {.RoiID = "1"}, New Roi() With {.RoiID = "2"}}
        Using dialogs As New Dialogs(), form As New FormRoiID()
            form.Initialize(rois, rois(1))
            For Each id In {"", "0", "99999999999", "1", "5"}
                Ui.Type(form, "TBRoiID", id)
                Ui.Click(form, "ButtonOk_Click")
            Next
            Assert.Equal({"Region of Interest ID should be numeric greater than zero", "Region of Interest ID should be a positive number",
                          "Region of Interest ID should be a positive number", "Region of Interest ID cannot be duplicated"}, dialogs.Messages)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal({"1", "5"}, rois.Select(Function(r) r.RoiID))
        End Using
    End Sub

    <Fact>
    Public Sub CollinearSegmentsOverlapOrMeetAndOnlyDistinctLinesAreParallel()
        Dim cut = Function(a1 As Point, a2 As Point, b1 As Point, b2 As Point)
                      Return VSegment.segmentIntersection(New VPoint(a1), New VPoint(a2), New VPoint(b1), New VPoint(b2), New VPoint())
                  End Function
        Assert.Equal(VSegment.IntersectionType.IT_OVERLAP, cut(New Point(0, 0), New Point(10, 0), New Point(10, 0), New Point(0, 0)))
        Assert.Equal(VSegment.IntersectionType.IT_CORNER_INTERSECTION, cut(New Point(0, 0), New Point(10, 0), New Point(10, 0), New Point(20, 0)))
        Assert.Equal(VSegment.IntersectionType.IT_PARALLEL, cut(New Point(0, 0), New Point(10, 0), New Point(0, 5), New Point(10, 5)))
    End Sub
End Class
