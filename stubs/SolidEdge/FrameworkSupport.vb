' Stand-in for the Solid Edge COM API (namespace SolidEdgeFrameworkSupport): a plain in-memory model
' that lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq

Namespace SolidEdgeFrameworkSupport

    Public Enum Geom2dOrientationConstants
        igGeom2dOrientClockwise = 1
        igGeom2dOrientCounterClockwise = 2
    End Enum

    Public Enum PatternOffsetTypeConstants
        sePatternFixedOffset = 1
        sePatternFillOffset = 2
    End Enum

    Public Enum TextBorderTypeConstants
        igTextBorderNone = 0
        igTextBorderRectangle = 1
    End Enum

    Public Enum TextHorizontalAlignmentConstants
        igTextHzAlignLeft = 1
        igTextHzAlignCenter = 2
        igTextHzAlignRight = 3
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
    ''' What the 2-D elements of a profile share: their profile, their style, their end points and
    ''' the meaning of their key point numbers.
    ''' </summary>
    Public MustInherit Class SketchElement2d
        Friend ReadOnly Owner As SolidEdgePart.Profile
        ''' <summary>Set when the element was made the profile's axis of revolution.</summary>
        Friend IsAxis As Boolean
        Private ReadOnly m_Style As New GeometryStyle2d

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            Owner = objOwner
        End Sub

        Public ReadOnly Property Style As GeometryStyle2d
            Get
                Return m_Style
            End Get
        End Property

        ''' <summary>Construction elements (the axis, or dashed ones) are not part of the region.</summary>
        Friend ReadOnly Property IsConstruction As Boolean
            Get
                Return IsAxis OrElse Not String.IsNullOrEmpty(m_Style.DashName)
            End Get
        End Property

        Friend MustOverride ReadOnly Property StartXY As Double()
        Friend MustOverride ReadOnly Property EndXY As Double()

        ''' <summary>True for an element with no ends (a circle).</summary>
        Friend Overridable ReadOnly Property HasNoEnds As Boolean
            Get
                Return False
            End Get
        End Property


        Protected Shared Function OutOfRange(ByVal Index As Integer) As Exception
            Return New ArgumentOutOfRangeException("KeypointIndex", Index, "The element has no key point " & Index & ".")
        End Function
    End Class

    ''' <summary>A line segment. Key points: 0 start, 1 end.</summary>
    Public Class Line2d
        Inherits SketchElement2d
        Friend ReadOnly X1 As Double, Y1 As Double, X2 As Double, Y2 As Double

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal dx1 As Double, ByVal dy1 As Double, ByVal dx2 As Double, ByVal dy2 As Double)
            MyBase.New(objOwner)
            X1 = dx1 : Y1 = dy1 : X2 = dx2 : Y2 = dy2
        End Sub

        Public Sub GetStartPoint(ByRef x As Double, ByRef y As Double)
            x = X1 : y = Y1
        End Sub

        Public Sub GetEndPoint(ByRef x As Double, ByRef y As Double)
            x = X2 : y = Y2
        End Sub

        Friend Overrides ReadOnly Property StartXY As Double()
            Get
                Return New Double() {X1, Y1}
            End Get
        End Property

        Friend Overrides ReadOnly Property EndXY As Double()
            Get
                Return New Double() {X2, Y2}
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A counter-clockwise arc about its center from its start point; the end lies on the same
    ''' radius in the direction of the given end point. Key points: 0 center, 1 start, 2 end.
    ''' </summary>
    Public Class Arc2d
        Inherits SketchElement2d
        Friend ReadOnly Xc As Double, Yc As Double, Xs As Double, Ys As Double, Xe As Double, Ye As Double

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal dxc As Double, ByVal dyc As Double, ByVal dxs As Double, ByVal dys As Double, ByVal dxe As Double, ByVal dye As Double)
            MyBase.New(objOwner)
            Dim r As Double = Math.Sqrt((dxs - dxc) ^ 2 + (dys - dyc) ^ 2)
            Dim d As Double = Math.Sqrt((dxe - dxc) ^ 2 + (dye - dyc) ^ 2)
            If r = 0 OrElse d = 0 Then Throw New ArgumentException("An arc needs its start and end away from its center.")
            Xc = dxc : Yc = dyc : Xs = dxs : Ys = dys
            Xe = dxc + (dxe - dxc) * r / d
            Ye = dyc + (dye - dyc) * r / d
        End Sub

        Public Sub GetStartPoint(ByRef x As Double, ByRef y As Double)
            x = Xs : y = Ys
        End Sub

        Public Sub GetEndPoint(ByRef x As Double, ByRef y As Double)
            x = Xe : y = Ye
        End Sub

        Friend Overrides ReadOnly Property StartXY As Double()
            Get
                Return New Double() {Xs, Ys}
            End Get
        End Property

        Friend Overrides ReadOnly Property EndXY As Double()
            Get
                Return New Double() {Xe, Ye}
            End Get
        End Property

    End Class

    ''' <summary>A full circle. Key point 0 is its center.</summary>
    Public Class Circle2d
        Inherits SketchElement2d
        Friend ReadOnly Xc As Double, Yc As Double, Radius As Double

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal dxc As Double, ByVal dyc As Double, ByVal dRadius As Double)
            MyBase.New(objOwner)
            If dRadius <= 0 Then Throw New ArgumentException("A circle needs a positive radius.", "Radius")
            Xc = dxc : Yc = dyc : Radius = dRadius
        End Sub

        Friend Overrides ReadOnly Property HasNoEnds As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>The point of the circle at angle 0 (where its edge starts).</summary>
        Friend Overrides ReadOnly Property StartXY As Double()
            Get
                Return New Double() {Xc + Radius, Yc}
            End Get
        End Property

        Friend Overrides ReadOnly Property EndXY As Double()
            Get
                Return StartXY
            End Get
        End Property

    End Class

    ''' <summary>A B-spline through its points. Key point i is point i (0 the start, NodeCount - 1 the end).</summary>
    Public Class BSplineCurve2d
        Inherits SketchElement2d
        Friend ReadOnly Points As Double()
        Friend ReadOnly Order As Integer

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile, ByVal intOrder As Integer, ByVal dblPoints As Double())
            MyBase.New(objOwner)
            Order = intOrder
            Points = dblPoints
        End Sub

        ''' <summary>The number of points the curve was made through.</summary>
        Public ReadOnly Property NodeCount As Integer
            Get
                Return Points.Length \ 2
            End Get
        End Property

        Public Sub GetStartPoint(ByRef x As Double, ByRef y As Double)
            x = Points(0) : y = Points(1)
        End Sub

        Public Sub GetEndPoint(ByRef x As Double, ByRef y As Double)
            x = Points(Points.Length - 2) : y = Points(Points.Length - 1)
        End Sub

        Friend Overrides ReadOnly Property StartXY As Double()
            Get
                Return New Double() {Points(0), Points(1)}
            End Get
        End Property

        Friend Overrides ReadOnly Property EndXY As Double()
            Get
                Return New Double() {Points(Points.Length - 2), Points(Points.Length - 1)}
            End Get
        End Property

    End Class

    ''' <summary>What the element collections of a profile share: a filtered view of its elements.</summary>
    Public MustInherit Class Elements2dBase(Of T As SketchElement2d)
        Implements IEnumerable

        Friend ReadOnly Owner As SolidEdgePart.Profile

        Friend Sub New(ByVal objOwner As SolidEdgePart.Profile)
            Owner = objOwner
        End Sub

        Private Function Items() As List(Of T)
            Return Owner.Elements.OfType(Of T)().ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property

        ''' <summary>The element at a 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Dim l As List(Of T) = Items()
                If Index < 1 OrElse Index > l.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return l(Index - 1)
            End Get
        End Property

        Protected Function Keep(ByVal element As T) As T
            Owner.Elements.Add(element)
            Return element
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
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

        ''' <summary>A curve of the given order through the first ArraySize points (x, y pairs) of Array.</summary>
        Public Function AddByPoints(ByVal Order As Integer, ByVal ArraySize As Integer, ByVal Array As Object) As BSplineCurve2d
            If ArraySize < 2 Then Throw New ArgumentException("A curve needs at least two points.", "ArraySize")
            If Order < 2 Then Throw New ArgumentException("The order must be 2 or more.", "Order")
            Dim values As Double() = New Double(ArraySize * 2 - 1) {}
            Dim source As System.Array = CType(Array, System.Array)
            If source Is Nothing OrElse source.Length < ArraySize * 2 Then Throw New ArgumentException("The array holds fewer than ArraySize points.", "Array")
            Dim i As Integer = 0
            For Each v As Object In source
                If i >= values.Length Then Exit For
                values(i) = CDbl(v)
                i += 1
            Next
            Return Keep(New BSplineCurve2d(Owner, Order, values))
        End Function
    End Class

#End Region

#Region "Relations and dimensions"

    ''' <summary>A 2-D relation as it was asked for: its kind, its elements and their key points.</summary>
    Public Class Relation2d
        Friend ReadOnly Kind As String
        Friend ReadOnly Object1 As Object, Object2 As Object
        Friend ReadOnly Keypoint1 As Integer, Keypoint2 As Integer

        Friend Sub New(ByVal strKind As String, ByVal obj1 As Object, ByVal int1 As Integer, ByVal obj2 As Object, ByVal int2 As Integer)
            Kind = strKind
            Object1 = obj1 : Keypoint1 = int1
            Object2 = obj2 : Keypoint2 = int2
        End Sub
    End Class

    ''' <summary>The relations of a profile. A key point relation joins two elements at those points.</summary>
    Public Class Relations2d
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of Relation2d)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Relation2d
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Function AddKeypoint(ByVal Object1 As Object, ByVal KeypointIndex1 As Integer, ByVal Object2 As Object, Optional ByVal KeypointIndex2 As Integer = 0, Optional ByVal GuaranteedOk As Object = Nothing) As Relation2d
            Return Keep(New Relation2d("Keypoint", Object1, KeypointIndex1, Object2, KeypointIndex2))
        End Function

        Public Function AddVertical(ByVal Object1 As Object) As Relation2d
            Return Keep(New Relation2d("Vertical", LineOf(Object1), 0, Nothing, 0))
        End Function

        Public Function AddHorizontal(ByVal Object1 As Object) As Relation2d
            Return Keep(New Relation2d("Horizontal", LineOf(Object1), 0, Nothing, 0))
        End Function

        Public Function AddFix(ByVal Object1 As Object) As Relation2d
            Return Keep(New Relation2d("Fix", Element(Object1), 0, Nothing, 0))
        End Function

        Public Function AddColinear(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep(New Relation2d("Colinear", LineLike(Object1), 0, LineLike(Object2), 0))
        End Function

        Public Function AddParallel(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep(New Relation2d("Parallel", LineLike(Object1), 0, LineLike(Object2), 0))
        End Function

        Public Function AddPerpendicular(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep(New Relation2d("Perpendicular", LineLike(Object1), 0, LineLike(Object2), 0))
        End Function

        Public Function AddTangent(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            Return Keep(New Relation2d("Tangent", Element(Object1), 0, Element(Object2), 0))
        End Function

        Public Function AddConcentric(ByVal Object1 As Object, ByVal Object2 As Object) As Relation2d
            For Each o As Object In New Object() {Object1, Object2}
                If Not (TypeOf o Is Arc2d OrElse TypeOf o Is Circle2d) Then Throw New ArgumentException("A concentric relation needs two arcs or circles.")
            Next
            Return Keep(New Relation2d("Concentric", Object1, 0, Object2, 0))
        End Function

        Private Function Keep(ByVal r As Relation2d) As Relation2d
            Items.Add(r)
            Return r
        End Function

        Private Shared Function Element(ByVal o As Object) As SketchElement2d
            If o Is Nothing Then Throw New ArgumentNullException("Object", "A relation needs an element.")
            If Not TypeOf o Is SketchElement2d Then Throw New ArgumentException("A relation needs a 2-D element.")
            Return DirectCast(o, SketchElement2d)
        End Function

        Private Shared Function LineOf(ByVal o As Object) As Line2d
            If Not TypeOf o Is Line2d Then Throw New ArgumentException("This relation needs a line.")
            Return DirectCast(o, Line2d)
        End Function

        Private Shared Function LineLike(ByVal o As Object) As Object
            If TypeOf o Is Line2d OrElse TypeOf o Is SolidEdgePart.RefAxis Then Return o
            Throw New ArgumentException("This relation needs a line or an axis.")
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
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

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function AddDistanceBetweenObjects(ByVal Object1 As Object, ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal KeyPoint1 As Boolean,
                                                  ByVal Object2 As Object, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double, ByVal KeyPoint2 As Boolean) As Dimension
            If Object1 Is Nothing OrElse Object2 Is Nothing Then Throw New ArgumentNullException("Object1", "A distance needs two elements.")
            Dim d As New Dimension(Object1, Object2)
            Items.Add(d)
            Return d
        End Function

        Public Function AddLength(ByVal Object1 As Object) As Dimension
            If Not TypeOf Object1 Is Line2d Then Throw New ArgumentException("A length dimension needs a line.", "Object1")
            Dim d As New Dimension(Object1, Nothing)
            Items.Add(d)
            Return d
        End Function
    End Class

#End Region

#Region "2-D patterns"

    ''' <summary>A circular 2-D pattern; Count is the number of occurrences around the arc.</summary>
    Public Class CircularPattern2d
        Friend Sub New(ByVal intCount As Integer)
            Count = intCount
        End Sub

        Public ReadOnly Property Count As Integer
    End Class

    Public Class CircularPatterns2d
        Friend ReadOnly Items As New List(Of CircularPattern2d)

        Public Function AddByArc(ByVal XCenter As Double, ByVal YCenter As Double, ByVal StartAngle As Double, ByVal Radius As Double, ByVal SweepAngle As Double,
                                 ByVal Orientation As Geom2dOrientationConstants, ByVal OffsetType As PatternOffsetTypeConstants, ByVal Count As Integer, ByVal Spacing As Double) As Object
            If Count < 1 Then Throw New ArgumentException("A pattern needs at least one occurrence.", "Count")
            Dim p As New CircularPattern2d(Count)
            Items.Add(p)
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    ''' <summary>A rectangular 2-D pattern; Count is XCount times YCount.</summary>
    Public Class RectangularPattern2d
        Friend Sub New(ByVal intCount As Integer)
            Count = intCount
        End Sub

        Public ReadOnly Property Count As Integer
    End Class

    Public Class RectangularPatterns2d
        Friend ReadOnly Items As New List(Of RectangularPattern2d)

        Public Function Add(ByVal XOrigin As Double, ByVal YOrigin As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double,
                            ByVal OffsetType As PatternOffsetTypeConstants, ByVal XCount As Integer, ByVal YCount As Integer, ByVal XSpacing As Double, ByVal YSpacing As Double) As Object
            If XCount < 1 OrElse YCount < 1 Then Throw New ArgumentException("A pattern needs at least one occurrence in each direction.")
            Dim p As New RectangularPattern2d(XCount * YCount)
            Items.Add(p)
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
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
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of TextBox)

        ''' <summary>A new empty text box spanning the two corner points.</summary>
        Public Function AddByTwoPoints(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double) As TextBox
            Dim t As New TextBox(New Double() {x1, y1, z1}, New Double() {x2, y2, z2})
            Items.Add(t)
            Return t
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TextBox
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

#End Region

End Namespace
