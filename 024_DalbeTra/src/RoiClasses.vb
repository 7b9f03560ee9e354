' Defines polygons that are edited point by point and used as regions of interest, and a list type
' that holds them. VPolygon stores its vertices in order and treats them as closed from the last
' vertex back to the first. It refuses a vertex whose new edge improperly crosses an existing
' edge, validates the closed shape, tests points by ray casting and finds nearby vertices and
' segments. Roi adds an id, an inclusion or exclusion type and a snap flag. UpdateSnapStatus must
' run before AddPoint, because AddPoint closes and validates the polygon, instead of adding a
' vertex, when the snap flag is set. RoiCollection deep-copies, compares element by element and
' looks up regions by contained point, nearby vertex, selection or id.
Imports System.Collections.Generic

<Serializable()> _
Public Class VPolygon
    Implements ICloneable

    ''' <summary>
    ''' Protected so that Roi can read the vertices directly.
    ''' </summary>
    Protected _P As List(Of VPoint) = New List(Of VPoint)

    ''' <summary>
    ''' The NonSerialized editing fields come back from deserialization with type defaults (False,
    ''' 0, Color.Empty), because neither constructors nor field initializers run then.
    ''' </summary>
    <NonSerialized()> _
    Protected _done As Boolean = False
    <NonSerialized()> _
    Protected _selectedSegment As Integer
    <NonSerialized()> _
    Protected _selected As Boolean
    <NonSerialized()> _
    Protected _color As Color = Color.Red

    ''' <summary>
    ''' -1 is the value that means no segment is selected.
    ''' </summary>
    Sub New()
        _selectedSegment = -1
        _selected = False
    End Sub

    Public Function IsDone() As Boolean
        Return _done
    End Function

    ''' <summary>
    ''' Tests the edge from the current last vertex to the new point. With zero or one vertex there
    ''' is no edge to test, so the first two points are always accepted, even though GetLastPoint is
    ''' Nothing on an empty list.
    ''' </summary>
    Public Function Add(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim P As VPoint = New VPoint(x, y)

        If Not SegmentIntersects(P, GetLastPoint, -1) Then
            _P.Add(P)
            Add = True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Needs at least three vertices. The closing edge (last to first) is tested against every
    ''' edge, then each edge i against all the others except itself.
    ''' </summary>
    Public Function Validate() As Boolean

        If _P.Count < 3 Then
            Return False
        End If

        ' -1 excludes no edge, so the closing edge is checked against the whole chain.
        If Not SegmentIntersects(_P(0), GetLastPoint, -1) Then
            For i As Integer = 0 To _P.Count - 2
                ' Passing i skips edge i itself, the edge from _P(i) to _P(i+1), which would
                ' otherwise be reported as coincident with itself.
                If SegmentIntersects(_P(i), _P(i + 1), i) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property GetNumPoints() As Integer
        Get
            Return _P.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the first vertex in list order whose squared distance is strictly less than radius
    ''' squared. It is not necessarily the nearest one, and no square root is needed.
    ''' </summary>
    Public Function SelectClosestVertex(ByVal p As Point, ByVal radius As Integer) As VPoint
        For i As Integer = 0 To _P.Count - 1
            If VPoint.Distance2(_P(i).PointValue, p) < radius * radius Then
                Return _P(i)
            End If
        Next
        Return Nothing
    End Function

    Public ReadOnly Property PointsList() As List(Of VPoint)
        Get
            Return _P
        End Get
    End Property

    ''' <summary>
    ''' VB array bounds are inclusive, so the array has 2*Count+1 entries: x,y pairs in vertex order
    ''' followed by a trailing 0. For example, three vertices give seven entries. An empty polygon
    ''' gives Nothing.
    ''' </summary>
    Public Function PointsIntegerArray() As Integer()
        If _P.Count = 0 Then Return Nothing

        Dim pos As Integer = 0
        Dim arr(2 * _P.Count) As Integer

        For Each p As VPoint In _P
            arr(pos) = p.X
            arr(pos + 1) = p.Y
            pos += 2
        Next
        Return arr
    End Function

    Public Property PenColor() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    ''' <summary>
    ''' An index at or beyond Count wraps to vertex 0, so asking for i+1 at the last vertex returns
    ''' the end of the closing edge. A negative index, or an empty list, throws.
    ''' </summary>
    Public Function GetPoint(ByVal index As Integer) As VPoint

        If (index < _P.Count) Then
            Return _P.Item(index)
        Else
            Return _P.Item(0)
        End If

    End Function

    Public Function GetLastPoint() As VPoint

        If (_P.Count > 0) Then
            Return _P.Item(_P.Count - 1)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Resets vertices, selection and the done flag, so the polygon can be drawn again from
    ''' scratch.
    ''' </summary>
    Public Sub Clear()
        _P.Clear()
        _selectedSegment = -1
        _selected = False
        _done = False ' edition is resumed
    End Sub

    Public Property SelectedSegment() As Integer
        Get
            Return _selectedSegment
        End Get
        Set(ByVal value As Integer)
            _selectedSegment = value
        End Set
    End Property

    Public Property IsSelected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
        End Set
    End Property

    ''' <summary>
    ''' Even-odd ray cast: each edge that the horizontal ray to the right of (x,y) crosses toggles
    ''' the result. A point exactly on a vertex counts as inside before any casting is done.
    ''' </summary>
    Public Function TestPointInside(ByVal x As Single, ByVal y As Single) As Boolean

        ' Determine if a point is inside a polygon
        ' Raycast

        ' if point is a vertex return true
        For i As Integer = 0 To _P.Count - 1
            Dim p As PointF = _P(i).PointValue
            If x = p.X And y = p.Y Then Return True
        Next


        Dim c As Boolean = False
        ' j starts at the last index, so the first edge tested is the closing edge from the last
        ' vertex to vertex 0. On an empty polygon neither loop runs and the result is False.
        Dim j As Integer = _P.Count - 1

        For i As Integer = 0 To _P.Count - 1

            Dim p1 As PointF = _P(i).PointValue
            If i > 0 Then j = i - 1
            Dim p2 As PointF = _P(j).PointValue

            ' The half-open test p1.Y <= y < p2.Y counts a vertex lying on the ray only once and
            ' never passes a horizontal edge, so the division below never divides by zero.
            If (((p1.Y <= y) And (y < p2.Y)) Or ((p2.Y <= y) And (y < p1.Y))) Then
                ' Example: square (0,0),(10,0),(10,10),(0,10) with point (5,5). Only the edge at
                ' x=10 gives an intersection to the right (5 < 10), so one toggle leaves the point
                ' inside.
                If (x < (p2.X - p1.X) * (y - p1.Y) / (p2.Y - p1.Y) + p1.X) Then
                    c = Not c
                End If
            End If
        Next
        Return c
    End Function

    Public Function TestPointInside(ByVal P As Point) As Boolean
        Return TestPointInside(P.X, P.Y)
    End Function


    ''' <summary>
    ''' Throws on an empty polygon. The closing edge, reported as index Count-1, is the first
    ''' candidate; edge i (vertex i to i+1) replaces it only when strictly closer, so ties keep the
    ''' earlier candidate. dist2 returns the winning value from GetClosestPoint2, and the closest
    ''' point in cp is discarded.
    ''' </summary>
    Public Function GetClosestSegmentIndex(ByVal sp As Point, ByRef dist2 As Double) As Integer
        Dim cp As VPoint = New VPoint(0, 0)  ' result
        Dim p As New VPoint(sp.X, sp.Y)
        Dim i2 As Integer = _P.Count - 1

        ' connect first vertex to last vertex

        dist2 = VSegment.GetClosestPoint2(_P(0), _P(_P.Count - 1), p, cp)

        For i As Integer = 0 To _P.Count - 2
            Dim dist2_tmp As Double = VSegment.GetClosestPoint2(_P(i), _P(i + 1), p, cp)
            If (dist2_tmp < dist2) Then
                dist2 = dist2_tmp
                i2 = i
            End If
        Next
        Return i2
    End Function

    ''' <summary>
    ''' Averages the vertices; for example (0,0),(10,0),(10,10),(0,10) gives (5,5). If either
    ''' coordinate sum is not positive, including on an empty polygon, the result stays (0,0) and no
    ''' division by zero happens.
    ''' </summary>
    Public Function GetCenter() As VPoint
        Dim X As Single = 0
        Dim Y As Single = 0

        Dim p As New VPoint(0, 0)

        For Each pt As VPoint In _P
            X += pt.X
            Y += pt.Y
        Next

        If X > 0 And Y > 0 Then
            p.X = X / _P.Count
            p.Y = Y / _P.Count
        End If
        Return p
    End Function

    ''' <summary>
    ''' Returns {minX, minY, maxX, maxY}. An empty polygon returns {MaxValue, MaxValue, -MaxValue,
    ''' -MaxValue}, so min is greater than max.
    ''' </summary>
    Public Function GetBoundingBox() As Integer()
        Dim A1 As Integer = Int32.MaxValue
        Dim A2 As Integer = Int32.MaxValue
        Dim B1 As Integer = 0 - A1
        Dim B2 As Integer = 0 - A2
        Dim x As Integer = 0
        Dim y As Integer = 0

        For Each p As VPoint In _P
            x = p.X
            y = p.Y
            If x < A1 Then A1 = x
            If y < A2 Then A2 = y
            If x > B1 Then B1 = x
            If y > B2 Then B2 = y
        Next
        Return New Integer() {A1, A2, B1, B2}
    End Function

    ''' <summary>
    ''' Tests segment p1-p2 against each stored edge (_P(i-1), _P(i)), except edge number
    ''' index_exclusion. It returns True as soon as a result other than corner, none, coincident or
    ''' parallel is found. The closing edge is never among the edges tested.
    ''' </summary>
    Private Function SegmentIntersects(ByVal p1 As VPoint, ByVal p2 As VPoint, ByVal index_exclusion As Integer) As Boolean
        Dim no_individ As Boolean = True

        ' test new segment with all list, exclude index_exclusion segment
        Dim P As New VPoint(0, 0)
        For i As Integer = 1 To _P.Count - 1
            ' Skipping i = index_exclusion+1 skips the edge from _P(index_exclusion) to the next
            ' vertex. With -1 this would be i = 0, which the loop never reaches.
            If i = index_exclusion + 1 Then Continue For

            Dim res As VSegment.IntersectionType = VSegment.segmentIntersection(p1, p2, _P(i - 1), _P(i), P)
            no_individ = no_individ And (res = VSegment.IntersectionType.IT_CORNER_INTERSECTION Or res = VSegment.IntersectionType.IT_NO_INTERSECTION Or res = VSegment.IntersectionType.IT_COINCIDENT Or res = VSegment.IntersectionType.IT_PARALLEL)

            If Not no_individ Then
                Exit For
            End If
        Next

        Return Not no_individ
    End Function

    ''' <summary>
    ''' Vertices are rebuilt as new VPoints, so the copy shares none of them with the source. _done
    ''' is not copied, so the copy starts with editing open.
    ''' </summary>
    Protected Overridable Function CopyTo(ByVal target As VPolygon) As VPolygon
        Dim zero As New VPolygon

        target._P = New List(Of VPoint)

        For Each p As VPoint In _P
            target._P.Add(New VPoint(p.X, p.Y, p.PenColor))
        Next
        target._selectedSegment = _selectedSegment
        target._selected = _selected
        target._color = _color

        Return target
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CopyTo(New VPolygon())
    End Function

    ''' <summary>
    ''' CType throws if obj is not a VPolygon. Only vertex count and vertex-by-vertex VPoint
    ''' equality are compared; pen color and selection are ignored.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim eq As Boolean

        If obj Is Nothing Then
            eq = False
        Else
            With CType(obj, VPolygon)
                If _P.Count <> ._P.Count Then
                    eq = False
                Else
                    For i As Integer = 0 To _P.Count - 1
                        If _P(i).Equals(._P(i)) = False Then
                            eq = False
                            GoTo out_eq
                        End If
                    Next
                    eq = True
                End If
            End With
        End If
out_eq:
        Return eq
    End Function


End Class

<Serializable()> _
Public Class Roi
    Inherits VPolygon
    Implements ICloneable

    ''' <summary>
    ''' A new Roi starts as ROI_INCLUSION; the enum has no zero member.
    ''' </summary>
    Public Enum TypeROI
        ROI_INCLUSION = 1
        ROI_EXCLUSION = 2
    End Enum

    Private _id As String
    Private _type As TypeROI
    <NonSerialized()> _
    Private _bRoiSnap As Boolean = False


    Sub New()
        _id = ""
        _type = TypeROI.ROI_INCLUSION
    End Sub

    Sub New(ByVal roi As Roi)

    End Sub

    Public Property RoiID() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Property RoiType As TypeROI
        Get
            Return _type
        End Get
        Set(value As TypeROI)
            _type = value
        End Set
    End Property

    Public Overloads Sub Clear()
        MyBase.Clear()
        _bRoiSnap = False
    End Sub

    ''' <summary>
    ''' Snap is set only with three or more vertices and when wp is within point_size of the first
    ''' vertex, limit included. For example, point_size 5, first vertex (0,0) and wp (3,4) give 25
    ''' &lt;= 25, so snap is on.
    ''' </summary>
    Public Sub UpdateSnapStatus(ByVal wp As Point, ByVal point_size As Integer)
        _bRoiSnap = False
        If _P.Count > 2 Then
            _bRoiSnap = VPoint.Distance2(wp, _P(0).PointValue) <= point_size * point_size
        End If
    End Sub

    Public ReadOnly Property Snapping() As Boolean
        Get
            Return _bRoiSnap
        End Get
    End Property

    ''' <summary>
    ''' In snap mode the call closes the polygon: _done takes the result of Validate and the call
    ''' returns False even when validation succeeds, so callers check IsDone. err_msg is only
    ''' assigned on failure.
    ''' </summary>
    Public Function AddPoint(ByVal x As Integer, ByVal y As Integer, ByRef err_msg As String) As Boolean
        If _bRoiSnap Then
            _done = Validate()
            If Not _done Then
                err_msg = "Invalid intersection find in polygon"
            End If
            _bRoiSnap = False
            Return False
        Else
            If Not Add(x, y) Then
                err_msg = "Invalid intersection find in polygon"
                Return False
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' The target argument is ignored and a fresh Roi is filled instead. This overload does not
    ''' override VPolygon.CopyTo, so it only runs when called with a Roi-typed argument, as
    ''' Roi.Clone does.
    ''' </summary>
    Protected Overloads Function CopyTo(ByVal target As Roi) As VPolygon
        Dim The_roi As Roi = CType(MyBase.CopyTo(New Roi), Roi)
        The_roi._bRoiSnap = _bRoiSnap
        The_roi._id = _id
        The_roi._type = _type
        Return The_roi
    End Function

    ''' <summary>
    ''' Id and type are compared before the vertices. An obj that is not a Roi throws on the cast.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim eq As Boolean

        If obj Is Nothing Then
            eq = False
        Else
            With CType(obj, Roi)
                If ._id <> _id Then
                    eq = False
                ElseIf ._type <> _type Then
                    eq = False
                Else
                    eq = MyBase.Equals(obj)
                End If
            End With
        End If

        Return eq
    End Function

    ''' <summary>
    ''' Re-implements ICloneable.Clone, so calls through the interface reach this version. Calling
    ''' Clone through a VPolygon-typed reference still runs VPolygon.Clone and returns a plain
    ''' VPolygon.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Return CopyTo(New Roi())
    End Function

End Class

<Serializable()> _
Public Class RoiCollection
    Inherits List(Of Roi)
    Implements ICloneable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each Roi is cloned, so editing the copy leaves obj's regions untouched. A Nothing obj
    ''' throws.
    ''' </summary>
    Public Sub New(ByVal obj As RoiCollection)
        Me.Clear()
        For Each roi As Roi In obj
            Me.Add(roi.Clone)
        Next
    End Sub

    ''' <summary>
    ''' Order matters: the same regions in a different order are not equal. A non-RoiCollection
    ''' argument throws on the cast.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim eq As Boolean

        If obj Is Nothing Then
            eq = False
        Else
            With CType(obj, RoiCollection)
                If Count <> .Count Then
                    eq = False
                Else
                    For i As Integer = 0 To Count - 1
                        If Not Item(i).Equals(.Item(i)) Then
                            eq = False
                            GoTo out_eq
                        End If
                    Next
                    eq = True
                End If
            End With
        End If
out_eq:
        Return eq
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New RoiCollection(Me)
    End Function

    ''' <summary>
    ''' Every selection is cleared first, so at most one Roi is selected afterwards. Where regions
    ''' overlap, the earliest one in the list wins.
    ''' </summary>
    Public Function SelectByPointInside(ByVal p As Point) As Roi
        ClearSelection()
        Dim roi As Roi = GetRoiByPointInside(p)
        If roi IsNot Nothing Then roi.IsSelected = True
        Return roi
    End Function

    Public Function GetRoiByPointInside(ByVal p As Point) As Roi
        For Each roi As Roi In Me
            If roi.TestPointInside(p) Then
                Return roi
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears all selections but does not select the owner. It returns the first matching vertex,
    ''' taking regions in list order, and sets virtual_roi to that vertex's owner, or to Nothing
    ''' when none matches.
    ''' </summary>
    Public Function SelectClosestVertex(ByVal p As Point, ByVal radius As Integer, ByRef virtual_roi As Roi) As VPoint
        ClearSelection()
        For Each roi As Roi In Me
            Dim vp As VPoint = roi.SelectClosestVertex(p, radius)
            If vp IsNot Nothing Then
                virtual_roi = roi
                Return vp
            End If
        Next
        virtual_roi = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Stops at the first invalid region; err_msg is left unchanged when every region passes.
    ''' </summary>
    Public Function Validate(ByRef err_msg As String) As Boolean
        For Each roi As Roi In Me
            If Not roi.Validate() Then
                err_msg = "Invalid intersection found in polygon"
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub ClearSelection()
        For Each roi As Roi In Me
            roi.IsSelected = False
            roi.SelectedSegment = -1
        Next
    End Sub

    ''' <summary>
    ''' Returns the first selected Roi in list order, or Nothing.
    ''' </summary>
    Public Function GetSelectedRoi() As Roi
        For Each roi As Roi In Me
            If roi.IsSelected Then
                Return roi
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first Roi in list order with that id; nothing here keeps ids unique.
    ''' </summary>
    Public Function GetRoiByID(ByVal roi_id As String) As Roi
        For Each roi As Roi In Me
            If roi_id = roi.RoiID Then
                Return roi
            End If
        Next
        Return Nothing
    End Function

End Class
