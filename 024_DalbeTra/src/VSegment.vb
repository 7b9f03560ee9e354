''' <summary>
''' Classifies how two line segments meet and supplies related plane-geometry helpers: dot and cross
''' products at a shared vertex, the angle from one point to another, midpoint and repeated-halving
''' subdivision, and the closest point on a segment to a given point. segmentIntersection solves the
''' two parametric line equations and, when the lines are parallel, falls back to endpoint equality
''' and distance comparisons built on VPoint.Equals and VPoint.Distance. CalculateAngle chains
''' DotProduct, CrossProductLength and the private ATan2. All members are shared and keep no state.
''' </summary>
Public Class VSegment

    Public Enum IntersectionType
        ' No intersection
        IT_NO_INTERSECTION
        ' Regular intersection, segments cross between end points
        IT_CROSS_INTERSECTION
        ' Segment intersection at corner
        IT_CORNER_INTERSECTION
        ' Segment intersection is coincident
        IT_COINCIDENT
        ' Segment intersection is coincident. The segments are collinear
        ' and overlap in a line segment.
        IT_OVERLAP
        ' Segment intersection is at one point and that point corresponds to
        ' the end of one or both segments. This result is equivalent to no intersection
        IT_TANGENT_INTERSECTION
        ' The segments do not intersect. They are parallel to one another
        IT_PARALLEL
    End Enum

    ''' <summary>
    ''' Returns how segment a1-a2 meets segment b1-b2 and writes the meeting point into pint. ua and
    ''' ub are the positions of that point along a and b, so both lying in 0..1 means it is on both
    ''' segments. Example: a=(0,0)-(2,0), b=(1,-1)-(1,1) gives numua=2, numub=2, denom=4, so
    ''' ua=ub=0.5, pint=(1,0) and IT_CROSS_INTERSECTION.
    ''' </summary>
    Public Shared Function segmentIntersection(ByVal a1 As VPoint, ByVal a2 As VPoint, ByVal b1 As VPoint, ByVal b2 As VPoint, ByRef pint As VPoint) As IntersectionType

        Dim ud As Double = 0
        Dim ua As Double = 0
        Dim ub As Double = 0
        Dim b0a1 As Boolean = False
        Dim b0a2 As Boolean = False
        Dim b1a1 As Boolean = False
        Dim b1a2 As Boolean = False

        Dim dxb3 As Double = b2.X - b1.X
        Dim dya13 As Double = a1.Y - b1.Y
        Dim dyb3 As Double = b2.Y - b1.Y
        Dim dxa13 As Double = a1.X - b1.X
        Dim dxa12 As Double = a2.X - a1.X
        Dim dya12 As Double = a2.Y - a1.Y

        Dim numua As Double = dxb3 * dya13 - dyb3 * dxa13
        Dim numub As Double = dxa12 * dya13 - dya12 * dxa13
        Dim denom As Double = dyb3 * dxa12 - dxb3 * dya12

        ' With a tolerance of zero every test below is exact: the lines count as parallel only
        ' when denom is exactly 0.
        Dim EPSILONMF As Double = 0.0

        If denom > EPSILONMF Or denom < -EPSILONMF Then
            ua = numua / denom
            ub = numub / denom
            If (-EPSILONMF <= ua) And (ua <= 1.0 + EPSILONMF) And (-EPSILONMF <= ub) And (ub <= 1.0 + EPSILONMF) Then
                ' pint must already hold an instance here because its fields are written in place;
                ' the collinear branch instead replaces it with a clone.
                pint.X = a1.X + ua * (a2.X - a1.X)
                pint.Y = a1.Y + ua * (a2.Y - a1.Y)
                ' Corner means the point is an endpoint shared by both segments, using exact
                ' coordinate equality.
                b0a1 = (a1.Equals(b1) And pint.Equals(a1))
                b0a2 = (a2.Equals(b1) And pint.Equals(a2))
                b1a1 = (a1.Equals(b2) And pint.Equals(a1))
                b1a2 = (a2.Equals(b2) And pint.Equals(a2))
                If (b0a1 Or b0a2 Or b1a1 Or b1a2) Then
                    Return IntersectionType.IT_CORNER_INTERSECTION
                End If
                ' Otherwise the point may still be an endpoint of just one segment, which is
                ' reported as tangent rather than as a crossing.
                b0a1 = a1.Equals(pint)
                b0a2 = a2.Equals(pint)
                b1a1 = b1.Equals(pint)
                b1a2 = b2.Equals(pint)
                If (b0a1 Or b0a2 Or b1a1 Or b1a2) Then
                    Return (IntersectionType.IT_TANGENT_INTERSECTION)
                End If
                Return IntersectionType.IT_CROSS_INTERSECTION

            Else
                Return IntersectionType.IT_NO_INTERSECTION
            End If
        ElseIf Math.Abs(numua) <= EPSILONMF Or Math.Abs(numub) <= EPSILONMF Then
            b0a1 = a1.Equals(b1)
            b0a2 = a2.Equals(b1)
            b1a1 = a1.Equals(b2)
            b1a2 = a2.Equals(b2)

            ' When several endpoints are shared, the last matching test decides which clone ends
            ' up in pint.
            If b0a1 Then
                pint = CType(a1.Clone(), VPoint)
            End If

            If b0a2 Then
                pint = CType(a2.Clone(), VPoint)
            End If

            If b1a1 Then
                pint = CType(a1.Clone(), VPoint)
            End If

            If b1a2 Then
                pint = CType(a2.Clone(), VPoint)
            End If

            ' Both endpoints shared, in either order, means the two segments are the same segment.
            If (b0a1 And b1a2) Or (b1a1 And b0a2) Then
                Return IntersectionType.IT_OVERLAP
            End If

            ' The fifth slot stays 0; since distances are never negative, after sorting darray(4)
            ' holds the largest of the four endpoint distances.
            Dim darray(0 To 4) As Double
            darray(0) = VPoint.Distance(a1, b1)
            darray(1) = VPoint.Distance(a2, b1)
            darray(2) = VPoint.Distance(a1, b2)
            darray(3) = VPoint.Distance(a2, b2)

            Array.Sort(darray)
            ' Collinear segments overlap when their farthest endpoints are closer than the sum of
            ' their lengths. Example: a=(0,0)-(1,0), b=(1,0)-(3,0) share (1,0); the largest
            ' distance is 3 and the sum is 1+2=3, so they only touch and give
            ' IT_CORNER_INTERSECTION.
            Dim segmentDistance As Double = VPoint.Distance(a1, a2) + VPoint.Distance(b1, b2)

            If (b0a1 Or b0a2 Or b1a1 Or b1a2) Then
                If darray(4) >= segmentDistance Then
                    Return IntersectionType.IT_CORNER_INTERSECTION
                Else
                    Return (IntersectionType.IT_COINCIDENT)
                End If

            End If
            ' No shared endpoint: for a=(0,0)-(1,0), b=(2,0)-(3,0) the largest distance 3 exceeds
            ' the sum 2, so they are disjoint; pint keeps whatever it held before the call.
            If darray(4) > segmentDistance Then
                Return IntersectionType.IT_NO_INTERSECTION
            Else
                Return IntersectionType.IT_COINCIDENT
            End If

        Else
            Return IntersectionType.IT_PARALLEL
        End If

    End Function

    ''' <summary>
    ''' Dot product of the vectors B-&gt;A and B-&gt;C, both measured from vertex B.
    ''' </summary>
    Public Shared Function DotProduct(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
        Dim BAx As Double = Ax - Bx
        Dim BAy As Double = Ay - By
        Dim BCx As Double = Cx - Bx
        Dim BCy As Double = Cy - By

        Return (BAx * BCx + BAy * BCy)
    End Function

    ''' <summary>
    ''' Z component of the cross product of B-&gt;A and B-&gt;C; its sign tells on which side of
    ''' B-&gt;C the point A lies.
    ''' </summary>
    Public Shared Function CrossProductLength(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
        Dim BAx As Double = Ax - Bx
        Dim BAy As Double = Ay - By
        Dim BCx As Double = Cx - Bx
        Dim BCy As Double = Cy - By

        Return (BAx * BCy - BAy * BCx)
    End Function

    ''' <summary>
    ''' Angle in radians between -pi and pi, built from the sign of each argument. Example: opp=-1,
    ''' adj=-1 gives atan(1)=pi/4, then pi-pi/4=3pi/4 for the negative adj, then -3pi/4 for the
    ''' negative opp. An adj within 0.0001 of zero is taken as a right angle.
    ''' </summary>
    Private Shared Function ATan2(ByVal opp As Double, ByVal adj As Double) As Double
        Dim alpha As Double = 0
        If Math.Abs(adj) < 0.0001 Then

            alpha = Math.PI / 2

        Else

            alpha = Math.Abs(Math.Atan(opp / adj))

        End If

        If adj < 0 Then

            alpha = Math.PI - alpha

        End If

        If opp < 0 Then

            alpha = -alpha

        End If

        Return alpha

    End Function

    ''' <summary>
    ''' With C = v1 + (1,0), dp equals v2.X - v1.X and cl equals v1.Y - v2.Y, so a smaller Y counts
    ''' as upward. Example: v1=(0,0), v2=(0,-5) gives dp=0, cl=5 and an angle of pi/2.
    ''' </summary>
    Public Shared Function CalculateAngle(ByVal v1 As VPoint, ByVal v2 As VPoint) As Double
        Dim dp As Double = DotProduct(v2.X, v2.Y, v1.X, v1.Y, v1.X + 1, v1.Y)
        Dim cl As Double = CrossProductLength(v2.X, v2.Y, v1.X, v1.Y, v1.X + 1, v1.Y)
        Dim theta As Double = ATan2(cl, dp)
        Return (theta)
    End Function

    Public Shared Function MidPoint(ByVal v1 As VPoint, ByVal v2 As VPoint) As VPoint
        Dim v3 As New VPoint()
        ' CInt rounds each coordinate to a whole number, with halves going to the even neighbour:
        ' (0,0) and (3,5) give (2,2).
        v3.X = CInt(0.5 * (v1.X + v2.X))
        v3.Y = CInt(0.5 * (v1.Y + v2.Y))

        Return (v3)
    End Function

    ''' <summary>
    ''' Halves the interval nTimes times, keeping the left or right half each time, and expects
    ''' nTimes of at least 1. Example: (0,0) to (8,0), divideLeft, nTimes=2 takes the midpoint of
    ''' (0,0) and (4,0), which is (2,0).
    ''' </summary>
    Public Shared Function SubDivide(ByVal v1 As VPoint, ByVal v2 As VPoint, ByVal divideLeft As Boolean, ByVal nTimes As Integer) As VPoint
        If nTimes = 1 Then
            Return MidPoint(v1, v2)
        Else
            If divideLeft Then
                Return (SubDivide(v1, MidPoint(v1, v2), divideLeft, nTimes - 1))
            Else
                Return (SubDivide(MidPoint(v1, v2), v2, divideLeft, nTimes - 1))
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the squared distance from sp to segment p1-p2 and, when cp is not Nothing, writes
    ''' the nearest segment point into it. t is the projection of p1-&gt;sp onto the segment,
    ''' clamped to the end points. Example: p1=(0,0), p2=(10,0), sp=(4,3) gives t=0.4, cp=(4,0) and
    ''' 9; sp=(-2,1) gives t=-0.2, so cp=p1 and the result is 5.
    ''' </summary>
    Public Shared Function GetClosestPoint2(ByVal p1 As VPoint, ByVal p2 As VPoint, ByVal sp As VPoint, ByRef cp As VPoint) As Double
        Dim t As Single

        ' Store the x,y components of the vector segment
        Dim vsx As Single = p2.X - p1.X
        Dim vsy As Single = p2.Y - p1.Y

        ' Test if the line has zero length (It happens)
        If vsx = 0 And vsy = 0 Then
            vsx = sp.X - p1.X
            vsy = sp.Y - p1.Y
            If cp IsNot Nothing Then
                cp.X = p1.X
                cp.Y = p1.Y
            End If
        Else
            ' Find the projection of the vector from p1 to the point in the line
            ' (using the line segment as vector). 
            ' The nearest point belongs to the line if it is between 0 and 1 
            t = ((sp.X - p1.X) * vsx + (sp.Y - p1.Y) * vsy) / (vsx * vsx + vsy * vsy)
            If t < 0 Then
                vsx = sp.X - p1.X
                vsy = sp.Y - p1.Y
                If cp IsNot Nothing Then
                    cp.X = p1.X
                    cp.Y = p1.Y
                End If
            ElseIf t > 1 Then
                vsx = sp.X - p2.X
                vsy = sp.Y - p2.Y
                If cp IsNot Nothing Then
                    cp.X = p2.X
                    cp.Y = p2.Y
                End If
            Else
                Dim cpx As Single = p1.X + t * vsx
                Dim cpy As Single = p1.Y + t * vsy
                If cp IsNot Nothing Then
                    cp.X = cpx
                    cp.Y = cpy
                End If
                vsx = sp.X - cpx
                vsy = sp.Y - cpy
            End If
        End If
        Return vsx * vsx + vsy * vsy

    End Function

End Class
