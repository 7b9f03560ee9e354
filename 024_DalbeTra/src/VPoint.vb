' Holds a 2D point as a single-precision PointF with a selection flag and a drawing colour; both
' are marked NonSerialized, so the coordinates are the only instance data that serialization
' carries. Equality compares coordinates only, while Clone and CopyFrom also carry selection and
' colour. The shared helpers work on coordinates alone: Distance2 gives the squared distance,
' Distance takes its square root, and RotatePoint builds a new point turned about an origin.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Drawing

<Serializable()>
Public Class VPoint
  Implements ICloneable

  Private _p As PointF

  <NonSerialized()>
  Private _selected As Boolean

  <NonSerialized()>
  Public Shared POINT_SIZE As Integer = 4

  <NonSerialized()>
  Private _color As Color = Drawing.Color.Red

  ' constructor(s)
  Public Sub New()
    _p.X = 0.0F
    _p.Y = 0.0F
    _selected = False
  End Sub

  Public Sub New(ByVal p As Drawing.Point)
    _p.X = CType(p.X, Single)
    _p.Y = CType(p.Y, Single)
    _selected = False
  End Sub

  ''' <summary>
  ''' Copies position and selection from p but not its colour, which stays at the default red; Clone
  ''' or CopyFrom carry the colour as well.
  ''' </summary>
  Public Sub New(ByVal p As VPoint)
    _p.X = p.X
    _p.Y = p.Y
    _selected = p._selected
  End Sub

  Public Sub New(ByVal x As Single, ByVal y As Single)
    _p.X = x
    _p.Y = y
  End Sub

  Public Sub New(ByVal x As Double, ByVal y As Double)
    _p.X = CType(x, Single)
    _p.Y = CType(y, Single)
  End Sub

  Public Sub New(ByVal x As Single, ByVal y As Single, ByVal co As Color)
    _p.X = x
    _p.Y = y
    _color = co
  End Sub

  Public ReadOnly Property PointValue() As PointF
    Get
      Return _p
    End Get
  End Property

  Public Property X() As Single
    Get
      Return _p.X
    End Get
    Set(ByVal value As Single)
      _p.X = value
    End Set
  End Property

  Public Property Y() As Single
    Get
      Return _p.Y
    End Get
    Set(ByVal value As Single)
      _p.Y = value
    End Set
  End Property

  Public Property Selected() As Boolean
    Get
      Return _selected
    End Get
    Set(ByVal value As Boolean)
      _selected = value
    End Set
  End Property

  Public Property PenColor() As Color
    Get
      Return _color
    End Get
    Set(value As Color)
      _color = value
    End Set
  End Property

  Public Function Clone() As Object Implements ICloneable.Clone
    Dim p As New VPoint()
    p.CopyFrom(Me)
    Return p
  End Function

  ''' <summary>
  ''' Compares X and Y exactly and ignores selection and colour; because GetType must match exactly,
  ''' a subclass instance never equals a VPoint with the same coordinates.
  ''' </summary>
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    ' If parameter is null or not of the same type return false.
    If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType() Then Return False

    Dim p As VPoint = CType(obj, VPoint)

    ' Return true if the fields match:
    Return (_p.X = p.X) And (_p.Y = p.Y)
  End Function

  Sub CopyFrom(ByVal p0 As VPoint)

    _p.X = p0.X
    _p.Y = p0.Y
    _selected = p0.Selected
    _color = p0._color

  End Sub

  ''' <summary>
  ''' Squared distance, for comparisons that need no square root. Example: (0,0) and (3,4) give 9 +
  ''' 16 = 25, and Distance then returns 5.
  ''' </summary>
  Public Shared Function Distance2(ByVal p1 As PointF, ByVal p2 As PointF) As Single
    Return (p1.X - p2.X) * (p1.X - p2.X) + (p1.Y - p2.Y) * (p1.Y - p2.Y)
  End Function

  Public Shared Function Distance(ByVal p1 As PointF, ByVal p2 As PointF) As Double
    Return (Math.Sqrt(CType(Distance2(p1, p2), Double)))
  End Function

  Public Shared Function Distance(ByVal p1 As VPoint, ByVal p2 As VPoint) As Double
    Return (Distance(p1.PointValue, p2.PointValue))
  End Function

  ''' <summary>
  ''' Rotates p about org by theta radians, counterclockwise when Y points up. Example: p=(2,0),
  ''' org=(1,0), theta=pi/2 gives (1,1) up to rounding. The result is a new point with the default
  ''' colour and no selection.
  ''' </summary>
  Public Shared Function RotatePoint(ByVal p As VPoint, ByVal org As VPoint, ByVal theta As Double) As VPoint
    Dim px As Double = org.X + (Math.Cos(theta) * (p.X - org.X) - Math.Sin(theta) * (p.Y - org.Y))
    Dim py As Double = org.Y + (Math.Sin(theta) * (p.X - org.X) + Math.Cos(theta) * (p.Y - org.Y))

    Dim poi As VPoint = New VPoint(px, py)

    Return (poi)
  End Function

End Class
