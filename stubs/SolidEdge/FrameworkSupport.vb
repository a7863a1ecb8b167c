' Stand-in for the Solid Edge COM API (namespace SolidEdgeFrameworkSupport): a plain in-memory model
' that lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections.Generic
Imports System.Linq

Namespace SolidEdgeFrameworkSupport

    Public Enum Geom2dOrientationConstants
        igGeom2dOrientClockwise = 1
    End Enum

    Public Enum PatternOffsetTypeConstants
        sePatternFixedOffset = 1
        sePatternFillOffset = 2
    End Enum

    Public Enum TextBorderTypeConstants
        igTextBorderRectangle = 1
    End Enum

    Public Enum TextHorizontalAlignmentConstants
        igTextHzAlignLeft = 1
    End Enum

#Region "Sketch elements"

    ''' <summary>How an element is drawn. A dash pattern marks construction geometry here.</summary>
    Public Class GeometryStyle2d
        Public Property LinearColor As Integer
        Public Property DashStrokePercent As Double
        Public Property DashName As String = ""
        Public Property Width As Double
    End Class

    ''' <summary>
    ''' What the 2-D elements of a profile share: their profile, their style and their end points
    ''' in sketch coordinates.
    ''' </summary>
    Public MustInherit Class SketchElement2d
        Friend ReadOnly Owner As SolidEdgePart.Profile
        Friend ReadOnly StartXY As Double(), EndXY As Double()
        ''' <summary>Set when the element was made the profile's axis of revolution.</summary>
        Friend IsAxis As Boolean

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal dblStart As Double(), ByVal dblEnd As Double())
            Owner = objOwner
            StartXY = dblStart
            EndXY = dblEnd
        End Sub

        Public ReadOnly Property Style As New GeometryStyle2d

        ''' <summary>Construction elements (the axis, or dashed ones) are not part of the region.</summary>
        Friend ReadOnly Property IsConstruction As Boolean
            Get
                Return IsAxis OrElse Style.DashName <> ""
            End Get
        End Property

        Public Sub GetStartPoint(ByRef x As Double, ByRef y As Double)
            x = StartXY(0) : y = StartXY(1)
        End Sub
    End Class

    Public Class Line2d
        Inherits SketchElement2d

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
            MyBase.New(objOwner, {x1, y1}, {x2, y2})
        End Sub
    End Class

    ''' <summary>
    ''' A counter-clockwise arc about its center from its start point; the end lies on the same
    ''' radius in the direction of the given end point.
    ''' </summary>
    Public Class Arc2d
        Inherits SketchElement2d

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal xc As Double, ByVal yc As Double, ByVal xs As Double, ByVal ys As Double, ByVal xe As Double, ByVal ye As Double)
            MyBase.New(objOwner, {xs, ys}, OnRadius(xc, yc, Math.Sqrt((xs - xc) ^ 2 + (ys - yc) ^ 2), xe, ye))
        End Sub

        ''' <summary>The point at radius r from the center in the direction of (x, y).</summary>
        Private Shared Function OnRadius(ByVal xc As Double, ByVal yc As Double, ByVal r As Double, ByVal x As Double, ByVal y As Double) As Double()
            Dim k As Double = r / Math.Sqrt((x - xc) ^ 2 + (y - yc) ^ 2)
            Return {xc + (x - xc) * k, yc + (y - yc) * k}
        End Function
    End Class

    ''' <summary>A full circle: it has no ends; its edge starts and ends at angle 0.</summary>
    Public Class Circle2d
        Inherits SketchElement2d

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal xc As Double, ByVal yc As Double, ByVal Radius As Double)
            MyBase.New(objOwner, {xc + Radius, yc}, {xc + Radius, yc})
        End Sub
    End Class

    ''' <summary>A B-spline through its points (x, y pairs).</summary>
    Public Class BSplineCurve2d
        Inherits SketchElement2d
        Friend ReadOnly Points As Double()

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal dblPoints As Double())
            MyBase.New(objOwner, {dblPoints(0), dblPoints(1)}, {dblPoints(dblPoints.Length - 2), dblPoints(dblPoints.Length - 1)})
            Points = dblPoints
        End Sub

        ''' <summary>The number of points the curve was made through.</summary>
        Public ReadOnly Property NodeCount As Integer
            Get
                Return Points.Length \ 2
            End Get
        End Property
    End Class

    ''' <summary>What the element collections of a profile share: a view of its elements of one kind.</summary>
    Public MustInherit Class Elements2dBase(Of T As SketchElement2d)
        Friend ReadOnly Owner As SolidEdgePart.Profile

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            Owner = objOwner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Elements.OfType(Of T)().Count()
            End Get
        End Property

        ''' <summary>The element at a 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return Owner.Elements.OfType(Of T)().ElementAt(Index - 1)
            End Get
        End Property

        Protected Function Keep(ByVal element As T) As T
            Owner.Elements.Add(element)
            Return element
        End Function
    End Class

    Public Class Lines2d
        Inherits Elements2dBase(Of Line2d)

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            MyBase.New(objOwner)
        End Sub

        Public Function AddBy2Points(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Line2d
            Return Keep(New Line2d(Owner, x1, y1, x2, y2))
        End Function
    End Class

    Public Class Arcs2d
        Inherits Elements2dBase(Of Arc2d)

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            MyBase.New(objOwner)
        End Sub

        Public Function AddByCenterStartEnd(ByVal xCenter As Double, ByVal yCenter As Double, ByVal xStart As Double, ByVal yStart As Double, ByVal xEnd As Double, ByVal yEnd As Double) As Arc2d
            Return Keep(New Arc2d(Owner, xCenter, yCenter, xStart, yStart, xEnd, yEnd))
        End Function
    End Class

    Public Class Circles2d
        Inherits Elements2dBase(Of Circle2d)

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            MyBase.New(objOwner)
        End Sub

        Public Function AddByCenterRadius(ByVal x As Double, ByVal y As Double, ByVal Radius As Double) As Circle2d
            Return Keep(New Circle2d(Owner, x, y, Radius))
        End Function
    End Class

    Public Class BSplineCurves2d
        Inherits Elements2dBase(Of BSplineCurve2d)

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            MyBase.New(objOwner)
        End Sub

        ''' <summary>A curve through the first ArraySize points (x, y pairs) of Array.</summary>
        Public Function AddByPoints(ByVal Order As Integer, ByVal ArraySize As Integer, ByVal Array As Object) As BSplineCurve2d
            Dim values As Double() = CType(Array, System.Array).Cast(Of Object)().Take(ArraySize * 2).Select(Function(v) CDbl(v)).ToArray()
            Return Keep(New BSplineCurve2d(Owner, values))
        End Function
    End Class

#End Region

#Region "Relations and dimensions"

    ''' <summary>A 2-D relation as it was asked for: its kind, its elements and their key points.</summary>
    Public Class Relation2d
        Friend ReadOnly Kind As String
        Friend ReadOnly Object1 As Object, Object2 As Object
        Friend ReadOnly Keypoint1 As Integer, Keypoint2 As Integer

        Friend Sub New(ByVal strKind As String, ByVal obj1 As Object, ByVal obj2 As Object, ByVal int1 As Integer, ByVal int2 As Integer)
            Kind = strKind
            Object1 = obj1 : Keypoint1 = int1
            Object2 = obj2 : Keypoint2 = int2
        End Sub
    End Class

    ''' <summary>The relations of a profile. A key point relation joins two elements at those points.</summary>
    Public Class Relations2d
        Friend ReadOnly Items As New List(Of Relation2d)

        Public Function AddKeypoint(ByVal Object1 As Object, ByVal KeypointIndex1 As Integer, ByVal Object2 As Object, ByVal KeypointIndex2 As Integer, Optional ByVal GuaranteedOk As Object = Nothing) As Relation2d
            Return Keep("Keypoint", Object1, Object2, KeypointIndex1, KeypointIndex2)
        End Function

        Public Function AddVertical(ByVal Object1 As Object) As Relation2d
            Return Keep("Vertical", Object1)
        End Function

        Public Function AddHorizontal(ByVal Object1 As Object) As Relation2d
            Return Keep("Horizontal", Object1)
        End Function

        Public Function AddFix(ByVal Object1 As Object) As Relation2d
            Return Keep("Fix", Object1)
        End Function

        Public Function AddColinear(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep("Colinear", Object1, Object2)
        End Function

        Public Function AddParallel(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep("Parallel", Object1, Object2)
        End Function

        Public Function AddPerpendicular(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep("Perpendicular", Object1, Object2)
        End Function

        Public Function AddTangent(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep("Tangent", Object1, Object2)
        End Function

        Public Function AddConcentric(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep("Concentric", Object1, Object2)
        End Function

        Private Function Keep(ByVal strKind As String, ByVal obj1 As Object, Optional ByVal obj2 As Object = Nothing, Optional ByVal int1 As Integer = 0, Optional ByVal int2 As Integer = 0) As Relation2d
            Dim r As New Relation2d(strKind, obj1, obj2, int1, int2)
            Items.Add(r)
            Return r
        End Function
    End Class

    Public Class Dimension
        Friend ReadOnly Object1 As Object, Object2 As Object

        Friend Sub New(ByVal obj1 As Object, ByVal obj2 As Object)
            Object1 = obj1 : Object2 = obj2
        End Sub

        ''' <summary>The name under which the dimension's value is exposed as a variable.</summary>
        Public Property ExposeName As String = ""
    End Class

    Public Class Dimensions
        Friend ReadOnly Items As New List(Of Dimension)

        Public Function AddDistanceBetweenObjects(ByVal Object1 As Object, ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal KeyPoint1 As Boolean,
                                                  ByVal Object2 As Object, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double, ByVal KeyPoint2 As Boolean) As Dimension
            Items.Add(New Dimension(Object1, Object2))
            Return Items.Last()
        End Function

        Public Function AddLength(ByVal Object1 As Object) As Dimension
            Items.Add(New Dimension(Object1, Nothing))
            Return Items.Last()
        End Function
    End Class

#End Region

#Region "2-D patterns"

    ''' <summary>A 2-D pattern drawn in a profile; Count is the number of occurrences it places, Step their distance along a rectangular pattern's Y.</summary>
    Public Class Pattern2d
        Friend ReadOnly Count As Integer
        Friend ReadOnly [Step] As Double

        Friend Sub New(ByVal intCount As Integer, Optional ByVal dblStep As Double = 0)
            Count = intCount
            [Step] = dblStep
        End Sub
    End Class

    ''' <summary>Circular patterns: Count occurrences around the arc.</summary>
    Public Class CircularPatterns2d
        Friend ReadOnly Items As New List(Of Pattern2d)

        Public Function AddByArc(ByVal XCenter As Double, ByVal YCenter As Double, ByVal StartAngle As Double, ByVal Radius As Double, ByVal SweepAngle As Double,
                                 ByVal Orientation As Geom2dOrientationConstants, ByVal OffsetType As PatternOffsetTypeConstants, ByVal Count As Integer, ByVal Spacing As Double) As Object
            Items.Add(New Pattern2d(Count))
            Return Items.Last()
        End Function
    End Class

    ''' <summary>Rectangular patterns: XCount times YCount occurrences.</summary>
    Public Class RectangularPatterns2d
        Friend ReadOnly Items As New List(Of Pattern2d)

        Public Function Add(ByVal XOrigin As Double, ByVal YOrigin As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double,
                            ByVal OffsetType As PatternOffsetTypeConstants, ByVal XCount As Integer, ByVal YCount As Integer, ByVal XSpacing As Double, ByVal YSpacing As Double) As Object
            Items.Add(New Pattern2d(XCount * YCount, YSpacing))
            Return Items.Last()
        End Function
    End Class

#End Region

#Region "Text"

    Public Class TextBox
        Friend ReadOnly Corner1 As Double(), Corner2 As Double()

        Friend Sub New(ByVal c1 As Double(), ByVal c2 As Double())
            Corner1 = c1 : Corner2 = c2
        End Sub

        Public Property BorderType As TextBorderTypeConstants
        Public Property BorderOffset As Double
        Public Property Text As String = ""
    End Class

    Public Class TextBoxes
        Friend ReadOnly Items As New List(Of TextBox)

        ''' <summary>A new empty text box spanning the two corner points.</summary>
        Public Function AddByTwoPoints(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double) As TextBox
            Items.Add(New TextBox({x1, y1, z1}, {x2, y2, z2}))
            Return Items.Last()
        End Function
    End Class

#End Region

End Namespace
