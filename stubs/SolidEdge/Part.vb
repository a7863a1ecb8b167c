' Stand-in for the Solid Edge COM API (namespace SolidEdgePart): a plain in-memory model that lets
' GearTeqSE run without the CAD system. Not the real API. Planes carry an origin and axes, profiles
' their 2-D elements, and features are kept in order with their inputs; faces and edges are derived
' from those inputs.

Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeGeometry

Namespace SolidEdgePart

#Region "Enums"

    Public Enum FeaturePropertyConstants
        igNone = 0
        igLeft = 1
        igRight = 2
        igSymmetric = 3
        igBoth = 4
        igOutside = 5
        igProfileBasedCrossSection = 6
        igEdgeBasedCrossSection = 7
    End Enum

    Public Enum KeypointEndConditionConstants
        seKeypointEndConditionNatural = 1
    End Enum

    ''' <summary>Which side of a parent plane a new plane goes to (offset or angle sign).</summary>
    Public Enum ReferenceElementConstants
        igReverseNormalSide = 1
        igNormalSide = 2
        igPivotEnd = 3
    End Enum

    Public Enum CoordinateSystemFeatureConstants
        seCoordSysXAxis = 1
        seCoordSysYAxis = 2
        seCoordSysZAxis = 3
    End Enum

    Public Enum PatternTypeConstants
        seSmartPattern = 1
    End Enum

#End Region

#Region "Document"

    ''' <summary>A part: reference planes, profiles, construction curves and one ordered list of features.</summary>
    Public Class PartDocument
        Inherits SolidEdgeDocument

        Friend ReadOnly AllProfiles As New List(Of Profile)
        Friend ReadOnly Features As New List(Of FeatureBase)
        Friend TheModel As Model
        Private ReadOnly m_RefPlanes As RefPlanes
        Private ReadOnly m_RefAxes As New RefAxes
        Private ReadOnly m_Models As Models
        Private ReadOnly m_ProfileSets As ProfileSets
        Private ReadOnly m_Sketches As Sketchs
        Private ReadOnly m_Constructions As New Constructions
        Private ReadOnly m_CoordinateSystems As New CoordinateSystems

        Friend Sub New()
            MyBase.New("Part")
            m_RefPlanes = New RefPlanes(Me)
            m_Models = New Models(Me)
            m_ProfileSets = New ProfileSets(Me)
            m_Sketches = New Sketchs(Me)
        End Sub

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Part"
            End Get
        End Property

        Public Property ComponentName As String = ""

        Public ReadOnly Property RefPlanes As RefPlanes
            Get
                Return m_RefPlanes
            End Get
        End Property

        ''' <summary>The axes made by Profile.SetAxisOfRevolution, in order.</summary>
        Public ReadOnly Property RefAxes As RefAxes
            Get
                Return m_RefAxes
            End Get
        End Property

        Public ReadOnly Property Models As Models
            Get
                Return m_Models
            End Get
        End Property

        Public ReadOnly Property ProfileSets As ProfileSets
            Get
                Return m_ProfileSets
            End Get
        End Property

        Public ReadOnly Property Sketches As Sketchs
            Get
                Return m_Sketches
            End Get
        End Property

        Public ReadOnly Property Constructions As Constructions
            Get
                Return m_Constructions
            End Get
        End Property

        Public ReadOnly Property CoordinateSystems As CoordinateSystems
            Get
                Return m_CoordinateSystems
            End Get
        End Property

        ''' <summary>The profile being edited: the newest one, unless it has been ended; else Nothing.</summary>
        Public Overrides ReadOnly Property ActiveSketch As Object
            Get
                If AllProfiles.Count = 0 OrElse AllProfiles(AllProfiles.Count - 1).Ended Then Return Nothing
                Return AllProfiles(AllProfiles.Count - 1)
            End Get
        End Property

        Friend Overrides Sub AddListing(ByVal lines As List(Of String))
            For Each p As Profile In AllProfiles
                lines.Add("Sketch: " & p.Name & " elements=" & p.Elements.Count.ToString() & " closed=" & p.IsClosed().ToString())
            Next
            For Each f As FeatureBase In Features
                lines.Add("Feature: " & f.GetType().Name & " " & f.Name & f.ListingSuffix())
            Next
            For i As Integer = 4 To m_RefPlanes.Count
                lines.Add("RefPlane: " & m_RefPlanes.Item(i).Name)
            Next
            For Each c As KeyPointCurve In m_Constructions.KeyPointCurves
                lines.Add("KeyPointCurve: " & c.Name & " points=" & c.PointCount.ToString())
            Next
        End Sub

    End Class

#End Region

#Region "Reference planes and axes"

    ''' <summary>A plane with an origin, two in-plane axes U and V, and the normal N = U x V.</summary>
    Public Class RefPlane
        Friend ReadOnly Origin As V3, U As V3, V As V3, N As V3

        Friend Sub New(ByVal strName As String, ByVal o As V3, ByVal uAxis As V3, ByVal vAxis As V3)
            Name = strName
            Origin = o
            U = uAxis.Unit()
            V = vAxis.Unit()
            N = U.Cross(V).Unit()
        End Sub

        Public Property Name As String
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>
    ''' The part's planes: 1 Top (normal Z), 2 Right (normal X), 3 Front (normal Y), then the planes
    ''' added, in order.
    ''' </summary>
    Public Class RefPlanes
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of RefPlane)

        Friend Sub New(ByVal doc As PartDocument)
            m_Items.Add(New RefPlane("Top Plane", New V3(0, 0, 0), New V3(1, 0, 0), New V3(0, 1, 0)))
            m_Items.Add(New RefPlane("Right Plane", New V3(0, 0, 0), New V3(0, 1, 0), New V3(0, 0, 1)))
            m_Items.Add(New RefPlane("Front Plane", New V3(0, 0, 0), New V3(1, 0, 0), New V3(0, 0, -1)))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>A plane by 1-based position or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As RefPlane
            Get
                If TypeOf Index Is String Then
                    For Each p As RefPlane In m_Items
                        If String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return p
                    Next
                    Throw New ArgumentException("There is no plane named " & CStr(Index) & ".", "Index")
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > m_Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return m_Items(i - 1)
            End Get
        End Property

        ''' <summary>A plane parallel to ParentPlane, Distance along its normal (igNormalSide) or against it.</summary>
        Public Function AddParallelByDistance(ByVal ParentPlane As Object, ByVal Distance As Double, ByVal NormalSide As ReferenceElementConstants) As RefPlane
            Dim parent As RefPlane = PlaneOf(ParentPlane)
            Dim dblSign As Double = If(NormalSide = ReferenceElementConstants.igReverseNormalSide, -1.0, 1.0)
            Return Keep(New RefPlane(NextName(), parent.Origin + parent.N * (Distance * dblSign), parent.U, parent.V))
        End Function

        ''' <summary>
        ''' ParentPlane turned by Angle (radians; igReverseNormalSide turns the other way) about the
        ''' pivot: the line where a pivot plane meets the parent, a pivot axis or edge, or, with no
        ''' pivot, the parent's U axis through its origin.
        ''' </summary>
        Public Function AddAngularByAngle(ByVal ParentPlane As Object, ByVal Angle As Double, ByVal NormalSide As ReferenceElementConstants,
                                          Optional ByVal Pivot As Object = Nothing,
                                          Optional ByVal PivotOrigin As ReferenceElementConstants = ReferenceElementConstants.igPivotEnd,
                                          Optional ByVal Local As Object = Nothing) As RefPlane
            Dim parent As RefPlane = PlaneOf(ParentPlane)
            Dim ptAxis As V3, dirAxis As V3
            If Pivot Is Nothing OrElse Pivot Is Reflection.Missing.Value Then
                ptAxis = parent.Origin : dirAxis = parent.U
            ElseIf TypeOf Pivot Is RefPlane Then
                Dim other As RefPlane = DirectCast(Pivot, RefPlane)
                dirAxis = parent.N.Cross(other.N)
                If dirAxis.Length() < 0.000000001 Then Throw New ArgumentException("The pivot plane is parallel to the parent plane.", "Pivot")
                Dim c1 As Double = parent.N.Dot(parent.Origin), c2 As Double = other.N.Dot(other.Origin)
                ptAxis = (other.N.Cross(dirAxis) * c1 + dirAxis.Cross(parent.N) * c2) * (1.0 / dirAxis.Dot(dirAxis))
            Else
                LineOf(Pivot, ptAxis, dirAxis)
            End If
            dirAxis = dirAxis.Unit()
            Dim a As Double = If(NormalSide = ReferenceElementConstants.igReverseNormalSide, -Angle, Angle)
            Dim o As V3 = ptAxis + (parent.Origin - ptAxis).Rotated(dirAxis, a)
            Return Keep(New RefPlane(NextName(), o, parent.U.Rotated(dirAxis, a), parent.V.Rotated(dirAxis, a)))
        End Function

        ''' <summary>
        ''' The plane through three points, each a key point (start, middle or end) of an edge. The
        ''' origin is the first point and U points to the second.
        ''' </summary>
        Public Function AddBy3Points(ByVal NumberOfPoints As Integer, ByVal Edges As Object, ByVal KeyPoints As Object, ByVal Local As Object) As RefPlane
            If NumberOfPoints <> 3 Then Throw New ArgumentException("A plane needs three points.", "NumberOfPoints")
            Dim aEdges As Array = CType(Edges, Array), aKeys As Array = CType(KeyPoints, Array)
            Dim pts(2) As V3
            For i As Integer = 0 To 2
                Dim e As Edge = TryCast(aEdges.GetValue(aEdges.GetLowerBound(0) + i), Edge)
                If e Is Nothing Then Throw New ArgumentException("Point " & (i + 1) & " has no edge.", "Edges")
                pts(i) = e.PointAt(CType(aKeys.GetValue(aKeys.GetLowerBound(0) + i), SolidEdgeConstants.KeyPointType))
            Next
            Dim u As V3 = pts(1) - pts(0)
            Dim n As V3 = u.Cross(pts(2) - pts(0))
            If u.Length() < 1.0E-12 OrElse n.Length() < 1.0E-12 * Math.Max(1.0, u.Length() ^ 2) Then
                Throw New ArgumentException("The three points lie on one line.", "Edges")
            End If
            Return Keep(New RefPlane(NextName(), pts(0), u, n.Cross(u)))
        End Function

        Private Function NextName() As String
            Return "RefPlane" & (m_Items.Count + 1).ToString()
        End Function

        Private Function Keep(ByVal p As RefPlane) As RefPlane
            m_Items.Add(p)
            Return p
        End Function

        Friend Shared Function PlaneOf(ByVal o As Object) As RefPlane
            If Not TypeOf o Is RefPlane Then Throw New ArgumentException("A reference plane is needed.", "ParentPlane")
            Return DirectCast(o, RefPlane)
        End Function

        ''' <summary>A point and direction of an axis, a sketch line or an edge.</summary>
        Friend Shared Sub LineOf(ByVal o As Object, ByRef pt As V3, ByRef dir As V3)
            If TypeOf o Is RefAxis Then
                o = DirectCast(o, RefAxis).Line
            End If
            If TypeOf o Is Line2d Then
                Dim l As Line2d = DirectCast(o, Line2d)
                pt = l.Owner.To3D(l.X1, l.Y1)
                dir = l.Owner.To3D(l.X2, l.Y2) - pt
            ElseIf TypeOf o Is Edge Then
                Dim e As Edge = DirectCast(o, Edge)
                pt = e.StartPoint
                dir = e.EndPoint - e.StartPoint
            Else
                Throw New ArgumentException("An axis, a line or an edge is needed.")
            End If
            If dir.Length() < 1.0E-15 Then Throw New ArgumentException("The axis has no length.")
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>An axis made from a sketch line by Profile.SetAxisOfRevolution.</summary>
    Public Class RefAxis
        Friend ReadOnly Line As Line2d

        Friend Sub New(ByVal strName As String, ByVal objLine As Line2d)
            Name = strName
            Line = objLine
        End Sub

        Public Property Name As String
        Public Property Visible As Boolean = True
    End Class

    Public Class RefAxes
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of RefAxis)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As RefAxis
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

#End Region

#Region "Profiles"

    Public Class ProfileSets
        Private ReadOnly m_Doc As PartDocument
        Private ReadOnly m_Items As New List(Of ProfileSet)

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        Public Function Add() As ProfileSet
            Dim s As New ProfileSet(m_Doc)
            m_Items.Add(s)
            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As ProfileSet
            Get
                Return m_Items(Index - 1)
            End Get
        End Property
    End Class

    Public Class ProfileSet
        Private ReadOnly m_Profiles As Profiles

        Friend Sub New(ByVal doc As PartDocument)
            m_Profiles = New Profiles(doc)
        End Sub

        Public ReadOnly Property Profiles As Profiles
            Get
                Return m_Profiles
            End Get
        End Property
    End Class

    ''' <summary>The part's sketches (the name is the API's own spelling).</summary>
    Public Class Sketchs
        Private ReadOnly m_Doc As PartDocument
        Private ReadOnly m_Items As New List(Of Sketch)

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        Public Function Add() As Sketch
            Dim s As New Sketch(m_Doc)
            m_Items.Add(s)
            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Sketch
            Get
                Return m_Items(Index - 1)
            End Get
        End Property
    End Class

    Public Class Sketch
        Private ReadOnly m_Profiles As Profiles

        Friend Sub New(ByVal doc As PartDocument)
            m_Profiles = New Profiles(doc)
        End Sub

        Public ReadOnly Property Profiles As Profiles
            Get
                Return m_Profiles
            End Get
        End Property
    End Class

    Public Class Profiles
        Implements IEnumerable

        Private ReadOnly m_Doc As PartDocument
        Private ReadOnly m_Items As New List(Of Profile)

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        ''' <summary>A new empty profile on the reference plane.</summary>
        Public Function Add(ByVal pRefPlaneDisp As Object) As Profile
            If Not TypeOf pRefPlaneDisp Is RefPlane Then Throw New ArgumentException("A profile needs a reference plane.", "pRefPlaneDisp")
            Dim p As New Profile(m_Doc, DirectCast(pRefPlaneDisp, RefPlane), "Sketch" & (m_Doc.AllProfiles.Count + 1).ToString())
            m_Items.Add(p)
            m_Doc.AllProfiles.Add(p)
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Profile
            Get
                Return m_Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A 2-D sketch on a reference plane: its elements, relations, dimensions and 2-D patterns.
    ''' Sketch coordinates are measured along the plane's U and V axes from its origin.
    ''' </summary>
    Public Class Profile
        Friend ReadOnly Document As PartDocument
        Friend ReadOnly Plane As RefPlane
        Friend ReadOnly Elements As New List(Of SketchElement2d)
        Friend Ended As Boolean
        Private ReadOnly m_Lines As Lines2d
        Private ReadOnly m_Arcs As Arcs2d
        Private ReadOnly m_Circles As Circles2d
        Private ReadOnly m_Splines As BSplineCurves2d
        Private ReadOnly m_Relations As New Relations2d
        Private ReadOnly m_Dimensions As New Dimensions
        Private ReadOnly m_CircularPatterns As New CircularPatterns2d
        Private ReadOnly m_RectangularPatterns As New RectangularPatterns2d

        Friend Sub New(ByVal doc As PartDocument, ByVal objPlane As RefPlane, ByVal strName As String)
            Document = doc
            Plane = objPlane
            Name = strName
            m_Lines = New Lines2d(Me)
            m_Arcs = New Arcs2d(Me)
            m_Circles = New Circles2d(Me)
            m_Splines = New BSplineCurves2d(Me)
        End Sub

        Public Property Name As String
        Public Property Visible As Boolean = True

        Public ReadOnly Property Lines2d As Lines2d
            Get
                Return m_Lines
            End Get
        End Property

        Public ReadOnly Property Arcs2d As Arcs2d
            Get
                Return m_Arcs
            End Get
        End Property

        Public ReadOnly Property Circles2d As Circles2d
            Get
                Return m_Circles
            End Get
        End Property

        Public ReadOnly Property BSplineCurves2d As BSplineCurves2d
            Get
                Return m_Splines
            End Get
        End Property

        Public ReadOnly Property Relations2d As Relations2d
            Get
                Return m_Relations
            End Get
        End Property

        Public ReadOnly Property Dimensions As Dimensions
            Get
                Return m_Dimensions
            End Get
        End Property

        Public ReadOnly Property CircularPatterns2d As CircularPatterns2d
            Get
                Return m_CircularPatterns
            End Get
        End Property

        Public ReadOnly Property RectangularPatterns2d As RectangularPatterns2d
            Get
                Return m_RectangularPatterns
            End Get
        End Property

        ''' <summary>Projects a model point onto the profile's plane, giving its sketch coordinates.</summary>
        Public Sub Convert3DCoordinate(ByVal x3d As Double, ByVal y3d As Double, ByVal z3d As Double, ByRef x2d As Double, ByRef y2d As Double)
            Dim d As V3 = New V3(x3d, y3d, z3d) - Plane.Origin
            x2d = d.Dot(Plane.U)
            y2d = d.Dot(Plane.V)
        End Sub

        ''' <summary>Makes the line the axis of revolution (it stops counting as profile geometry) and returns the axis.</summary>
        Public Function SetAxisOfRevolution(ByVal LineForAxis As Object) As RefAxis
            If TypeOf LineForAxis Is RefAxis Then Return DirectCast(LineForAxis, RefAxis)
            If Not TypeOf LineForAxis Is Line2d Then Throw New ArgumentException("The axis of revolution must be a line.", "LineForAxis")
            Dim l As Line2d = DirectCast(LineForAxis, Line2d)
            If l.Owner Is Me Then l.IsAxis = True
            Dim axes As RefAxes = Document.RefAxes
            Dim a As New RefAxis("RefAxis" & (axes.Count + 1).ToString(), l)
            axes.Items.Add(a)
            Return a
        End Function

        ''' <summary>Ends editing. Returns 0 when the profile is closed and 1 when it is not.</summary>
        Public Function [End](ByVal ValidationCriteria As SolidEdgeConstants.ProfileValidationConstants) As Integer
            Ended = True
            Return If(IsClosed(), 0, 1)
        End Function

        ''' <summary>The model point of a sketch point.</summary>
        Friend Function To3D(ByVal x As Double, ByVal y As Double) As V3
            Return Plane.Origin + Plane.U * x + Plane.V * y
        End Function

        ''' <summary>
        ''' True when the profile has non-construction elements and each end of each of them meets
        ''' an end of another one (within 1e-7 of the sketch's size, at least 1e-7 m). Circles have
        ''' no ends.
        ''' </summary>
        Friend Function IsClosed() As Boolean
            Dim items As List(Of SketchElement2d) = Elements.Where(Function(e) Not e.IsConstruction).ToList()
            If items.Count = 0 Then Return False
            Dim dblExtent As Double = 1.0
            For Each e As SketchElement2d In items
                For Each p As Double() In New Double()() {e.StartXY, e.EndXY}
                    dblExtent = Math.Max(dblExtent, Math.Max(Math.Abs(p(0)), Math.Abs(p(1))))
                Next
            Next
            Dim tol As Double = 0.0000001 * dblExtent
            For Each e As SketchElement2d In items
                If e.HasNoEnds Then Continue For
                For intEnd As Integer = 0 To 1
                    Dim p As Double() = If(intEnd = 0, e.StartXY, e.EndXY)
                    Dim met As Boolean = False
                    For Each other As SketchElement2d In items
                        If other Is e OrElse other.HasNoEnds Then Continue For
                        If Near(p, other.StartXY, tol) OrElse Near(p, other.EndXY, tol) Then met = True : Exit For
                    Next
                    If Not met AndAlso Not TypeOf e Is Line2d AndAlso Near(e.StartXY, e.EndXY, tol) Then met = True
                    If Not met Then Return False
                Next
            Next
            Return True
        End Function


        Private Shared Function Near(ByVal a As Double(), ByVal b As Double(), ByVal tol As Double) As Boolean
            Return Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2) <= tol
        End Function

        ''' <summary>The profiles given to a feature: the first intCount entries of the array, each a profile.</summary>
        Friend Shared Function ListOf(ByVal intCount As Integer, ByVal objArray As Object) As List(Of Profile)
            Dim result As New List(Of Profile)
            If TypeOf objArray Is Profile Then
                result.Add(DirectCast(objArray, Profile))
            Else
                Dim a As Array = TryCast(objArray, Array)
                If a Is Nothing Then Throw New ArgumentException("An array of profiles is needed.")
                For i As Integer = 0 To intCount - 1
                    If i >= a.Length Then Throw New ArgumentException("The array holds fewer profiles than its count.")
                    Dim p As Profile = TryCast(a.GetValue(a.GetLowerBound(0) + i), Profile)
                    If p Is Nothing Then Throw New ArgumentException("Entry " & (i + 1) & " of the array is not a profile.")
                    result.Add(p)
                Next
            End If
            If result.Count = 0 Then Throw New ArgumentException("A feature needs at least one profile.")
            Return result
        End Function
    End Class

#End Region

#Region "Constructions"

    Public Class Constructions
        Private ReadOnly m_KeyPointCurves As New KeyPointCurves

        Public ReadOnly Property KeyPointCurves As KeyPointCurves
            Get
                Return m_KeyPointCurves
            End Get
        End Property
    End Class

    ''' <summary>A 3-D curve through key points (x, y, z in model space).</summary>
    Public Class KeyPointCurve
        Friend ReadOnly Points As Double()

        Friend Sub New(ByVal strName As String, ByVal dblPoints As Double())
            Name = strName
            Points = dblPoints
        End Sub

        Public Property Name As String
        Public Property Visible As Boolean = True

        Friend ReadOnly Property PointCount As Integer
            Get
                Return Points.Length \ 3
            End Get
        End Property

        ''' <summary>
        ''' The curve seen as an array: a copy of its points (x, y, z triples). The program keeps
        ''' curves in an Array variable (Create3dCurvesSE), which compiles only with a conversion.
        ''' </summary>
        Public Shared Narrowing Operator CType(ByVal curve As KeyPointCurve) As Array
            If curve Is Nothing Then Return Nothing
            Return CType(curve.Points.Clone(), Double())
        End Operator
    End Class

    Public Class KeyPointCurves
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of KeyPointCurve)

        ''' <summary>A curve through the first NumberOfPoints points (x, y, z triples) of Points.</summary>
        Public Function AddEx(ByVal NumberOfPoints As Integer, ByVal PointTypes As Object, ByVal Contexts As Object, ByVal KeyPointTypes As Object, ByVal Points As Object,
                              ByVal StartCondition As KeypointEndConditionConstants, ByVal EndCondition As KeypointEndConditionConstants) As KeyPointCurve
            If NumberOfPoints < 2 Then Throw New ArgumentException("A curve needs at least two points.", "NumberOfPoints")
            Dim a As Array = TryCast(Points, Array)
            If a Is Nothing OrElse a.Length < NumberOfPoints * 3 Then Throw New ArgumentException("Points holds fewer than NumberOfPoints points.", "Points")
            Dim values As Double() = New Double(NumberOfPoints * 3 - 1) {}
            For i As Integer = 0 To values.Length - 1
                values(i) = CDbl(a.GetValue(a.GetLowerBound(0) + i))
            Next
            Dim c As New KeyPointCurve("KeyPointCurve" & (m_Items.Count + 1).ToString(), values)
            m_Items.Add(c)
            Return c
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As KeyPointCurve
            Get
                Return m_Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A coordinate system at a point, turned about X, then Y, then Z (radians).</summary>
    Public Class CoordinateSystem
        Private ReadOnly m_Origin As V3
        Private ReadOnly m_Axes(2) As V3

        Friend Sub New(ByVal o As V3, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double)
            m_Origin = o
            Dim basis As V3() = {New V3(1, 0, 0), New V3(0, 1, 0), New V3(0, 0, 1)}
            For i As Integer = 0 To 2
                m_Axes(i) = basis(i).Rotated(basis(0), rx).Rotated(basis(1), ry).Rotated(basis(2), rz)
            Next
        End Sub

        Public Property Visible As Boolean = True

        ''' <summary>The edge of an axis: from the origin one unit along it.</summary>
        Public Function Item(ByVal Index As CoordinateSystemFeatureConstants) As Object
            Dim i As Integer
            Select Case Index
                Case CoordinateSystemFeatureConstants.seCoordSysXAxis : i = 0
                Case CoordinateSystemFeatureConstants.seCoordSysYAxis : i = 1
                Case CoordinateSystemFeatureConstants.seCoordSysZAxis : i = 2
                Case Else : Throw New ArgumentOutOfRangeException("Index")
            End Select
            Return New Edge(m_Origin, m_Origin + m_Axes(i))
        End Function
    End Class

    Public Class CoordinateSystems
        Private ReadOnly m_Items As New List(Of CoordinateSystem)

        Public Function Add(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double) As CoordinateSystem
            Dim c As New CoordinateSystem(New V3(x, y, z), rx, ry, rz)
            m_Items.Add(c)
            Return c
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property
    End Class

#End Region

#Region "Models and features"

    ''' <summary>The part's models: none until the first protrusion, then one.</summary>
    Public Class Models
        Private ReadOnly m_Doc As PartDocument

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return If(m_Doc.TheModel Is Nothing, 0, 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Model
            Get
                If Index <> 1 OrElse m_Doc.TheModel Is Nothing Then Throw New ArgumentOutOfRangeException("Index", "The part has no model " & Index & ".")
                Return m_Doc.TheModel
            End Get
        End Property

        Private Function ModelFor(ByVal f As FeatureBase) As Model
            If m_Doc.TheModel Is Nothing Then m_Doc.TheModel = New Model(m_Doc)
            m_Doc.TheModel.Keep(f)
            Return m_Doc.TheModel
        End Function

        ''' <summary>Revolves the profiles about the axis by Angle (radians) and returns the model.</summary>
        Public Function AddFiniteRevolvedProtrusion(ByVal NumberOfProfiles As Integer, ByVal ProfileArray As Object, ByVal ReferenceAxis As Object,
                                                    ByVal ProfileSide As FeaturePropertyConstants, ByVal Angle As Double) As Model
            Return ModelFor(New RevolvedProtrusion(Profile.ListOf(NumberOfProfiles, ProfileArray), ReferenceAxis, Angle))
        End Function

        ''' <summary>Extrudes the profiles by Distance and returns the model.</summary>
        Public Function AddFiniteExtrudedProtrusion(ByVal NumberOfProfiles As Integer, ByVal ProfileArray As Object,
                                                    ByVal ProfilePlaneSide As FeaturePropertyConstants, ByVal Distance As Double) As Model
            Return ModelFor(New ExtrudedProtrusion(Profile.ListOf(NumberOfProfiles, ProfileArray), Distance))
        End Function
    End Class

    ''' <summary>The solid of a part. Its feature collections are views of the part's one feature list.</summary>
    Public Class Model
        Friend ReadOnly Document As PartDocument

        Friend Sub New(ByVal doc As PartDocument)
            Document = doc
        End Sub

        Public Property Name As String = "Model1"

        Public ReadOnly Property Body As Body
            Get
                Return New Body(Me)
            End Get
        End Property

        ''' <summary>Adds a feature to the part's list, giving it a default name such as "ExtrudedCutout2".</summary>
        Friend Function Keep(Of T As FeatureBase)(ByVal f As T) As T
            Dim strKind As String = f.GetType().Name
            f.Name = strKind & (Document.Features.Where(Function(x) x.GetType() Is f.GetType()).Count() + 1).ToString()
            Document.Features.Add(f)
            Return f
        End Function

        Public ReadOnly Property RevolvedProtrusions As RevolvedProtrusions
            Get
                Return New RevolvedProtrusions(Me)
            End Get
        End Property

        Public ReadOnly Property ExtrudedCutouts As ExtrudedCutouts
            Get
                Return New ExtrudedCutouts(Me)
            End Get
        End Property

        Public ReadOnly Property RevolvedCutouts As RevolvedCutouts
            Get
                Return New RevolvedCutouts(Me)
            End Get
        End Property

        Public ReadOnly Property HelixCutouts As HelixCutouts
            Get
                Return New HelixCutouts(Me)
            End Get
        End Property

        Public ReadOnly Property LoftedCutouts As LoftedCutouts
            Get
                Return New LoftedCutouts(Me)
            End Get
        End Property

        Public ReadOnly Property SweptCutouts As SweptCutouts
            Get
                Return New SweptCutouts(Me)
            End Get
        End Property

        Public ReadOnly Property Patterns As Patterns
            Get
                Return New Patterns(Me)
            End Get
        End Property
    End Class

    ''' <summary>What the features share: a name, the profiles they came from, and their side faces.</summary>
    Public MustInherit Class FeatureBase
        Friend ReadOnly Profiles As List(Of Profile)

        Friend Sub New(ByVal objProfiles As List(Of Profile))
            Profiles = If(objProfiles, New List(Of Profile))
        End Sub

        Public Property Name As String = ""

        ''' <summary>The faces the feature makes from its profiles (none unless overridden).</summary>
        Friend Overridable Function SideFaceList() As List(Of Face)
            Return New List(Of Face)
        End Function

        ''' <summary>Extra text after the name in the listing.</summary>
        Friend Overridable Function ListingSuffix() As String
            Return ""
        End Function

        ''' <summary>The non-construction elements of the feature's profiles.</summary>
        Friend Function RegionElements() As IEnumerable(Of SketchElement2d)
            Return Profiles.SelectMany(Function(p) p.Elements).Where(Function(e) Not e.IsConstruction)
        End Function

        ''' <summary>Faces of a revolution: each profile line gives a cylinder when it runs parallel to the axis, a plane when square to it, else a cone. Lines on the axis give none.</summary>
        Protected Function RevolvedFaces(ByVal objAxis As Object) As List(Of Face)
            Dim ptAxis As V3, dirAxis As V3
            RefPlanes.LineOf(objAxis, ptAxis, dirAxis)
            dirAxis = dirAxis.Unit()
            Dim result As New List(Of Face)
            For Each l As Line2d In RegionElements().OfType(Of Line2d)()
                Dim p1 As V3 = l.Owner.To3D(l.X1, l.Y1), p2 As V3 = l.Owner.To3D(l.X2, l.Y2)
                Dim d As V3 = p2 - p1
                If d.Length() < 1.0E-15 Then Continue For
                Dim tol As Double = 0.000000001 * Math.Max(1.0, d.Length())
                If (p1 - ptAxis).Cross(dirAxis).Length() <= tol AndAlso (p2 - ptAxis).Cross(dirAxis).Length() <= tol Then Continue For
                Dim u As V3 = d.Unit()
                If u.Cross(dirAxis).Length() < 0.000000001 Then
                    result.Add(New Face(SolidEdgeConstants.GNTTypePropertyConstants.igCylinder))
                ElseIf Math.Abs(u.Dot(dirAxis)) < 0.000000001 Then
                    result.Add(New Face(SolidEdgeConstants.GNTTypePropertyConstants.igPlane))
                Else
                    result.Add(New Face(SolidEdgeConstants.GNTTypePropertyConstants.igCone))
                End If
            Next
            Return result
        End Function

        ''' <summary>Faces of an extrusion: a plane per profile line, a cylinder per arc or circle.</summary>
        Protected Function ExtrudedFaces() As List(Of Face)
            Dim result As New List(Of Face)
            For Each e As SketchElement2d In RegionElements()
                If TypeOf e Is Line2d Then
                    result.Add(New Face(SolidEdgeConstants.GNTTypePropertyConstants.igPlane))
                ElseIf TypeOf e Is Arc2d OrElse TypeOf e Is Circle2d Then
                    result.Add(New Face(SolidEdgeConstants.GNTTypePropertyConstants.igCylinder))
                End If
            Next
            Return result
        End Function

        Friend Shared Function ProfileOf(ByVal o As Object) As Profile
            If Not TypeOf o Is Profile Then Throw New ArgumentException("A profile is needed.", "Profile")
            Return DirectCast(o, Profile)
        End Function

        Friend Shared Function AxisOf(ByVal o As Object) As Object
            If Not (TypeOf o Is RefAxis OrElse TypeOf o Is Line2d) Then Throw New ArgumentException("An axis is needed.")
            Return o
        End Function
    End Class

    Public Class ExtrudedProtrusion
        Inherits FeatureBase
        Friend ReadOnly Distance As Double

        Friend Sub New(ByVal objProfiles As List(Of Profile), ByVal dblDistance As Double)
            MyBase.New(objProfiles)
            Distance = dblDistance
        End Sub

        Friend Overrides Function SideFaceList() As List(Of Face)
            Return ExtrudedFaces()
        End Function
    End Class

    ''' <summary>A revolution of profiles about an axis.</summary>
    Public Class RevolvedProtrusion
        Inherits FeatureBase
        Friend ReadOnly Axis As Object
        Friend ReadOnly Angle As Double

        Friend Sub New(ByVal objProfiles As List(Of Profile), ByVal objAxis As Object, ByVal dblAngle As Double)
            MyBase.New(objProfiles)
            Axis = AxisOf(objAxis)
            Angle = dblAngle
        End Sub

        ''' <summary>One face per profile line (cylindrical when the line runs parallel to the axis).</summary>
        Public ReadOnly Property SideFaces As Faces
            Get
                Return New Faces(SideFaceList())
            End Get
        End Property

        Friend Overrides Function SideFaceList() As List(Of Face)
            Return RevolvedFaces(Axis)
        End Function

        ''' <summary>The edges of the feature: one per profile element, from its start to its end in model space.</summary>
        Default Public ReadOnly Property Item(ByVal QueryType As SolidEdgeGeometry.FeatureTopologyQueryTypeConstants) As Edges
            Get
                Dim result As New List(Of Edge)
                For Each e As SketchElement2d In RegionElements()
                    Dim s As Double() = e.StartXY, t As Double() = e.EndXY
                    result.Add(New Edge(e.Owner.To3D(s(0), s(1)), e.Owner.To3D(t(0), t(1))))
                Next
                Return New Edges(result)
            End Get
        End Property
    End Class

    Public Class ExtrudedCutout
        Inherits FeatureBase
        ''' <summary>The depth, or -1 for a cut through all.</summary>
        Friend ReadOnly Depth As Double

        Friend Sub New(ByVal objProfile As Profile, ByVal dblDepth As Double)
            MyBase.New(New List(Of Profile) From {objProfile})
            Depth = dblDepth
        End Sub

        Friend Overrides Function SideFaceList() As List(Of Face)
            Return ExtrudedFaces()
        End Function
    End Class

    Public Class RevolvedCutout
        Inherits FeatureBase
        Friend ReadOnly Axis As Object
        Friend ReadOnly Angle As Double

        Friend Sub New(ByVal objProfile As Profile, ByVal objAxis As Object, ByVal dblAngle As Double)
            MyBase.New(New List(Of Profile) From {objProfile})
            Axis = AxisOf(objAxis)
            Angle = dblAngle
        End Sub

        Friend Overrides Function SideFaceList() As List(Of Face)
            Return RevolvedFaces(Axis)
        End Function
    End Class

    Public Class HelixCutout
        Inherits FeatureBase
        Friend ReadOnly Axis As Object
        Friend ReadOnly Pitch As Double, Turns As Double

        Friend Sub New(ByVal objProfiles As List(Of Profile), ByVal objAxis As Object, ByVal dblPitch As Double, ByVal dblTurns As Double)
            MyBase.New(objProfiles)
            Axis = AxisOf(objAxis)
            Pitch = dblPitch : Turns = dblTurns
        End Sub
    End Class

    Public Class LoftedCutout
        Inherits FeatureBase

        Friend Sub New(ByVal objProfiles As List(Of Profile))
            MyBase.New(objProfiles)
        End Sub
    End Class

    Public Class SweptCutout
        Inherits FeatureBase
        Friend ReadOnly Paths As List(Of Object)

        Friend Sub New(ByVal objProfiles As List(Of Profile), ByVal objPaths As List(Of Object))
            MyBase.New(objProfiles)
            Paths = objPaths
        End Sub
    End Class

    ''' <summary>Copies of features placed by a profile's 2-D pattern; Count comes from that pattern.</summary>
    Public Class Pattern
        Inherits FeatureBase
        Friend ReadOnly Seeds As List(Of FeatureBase)
        Friend ReadOnly Count As Integer

        Friend Sub New(ByVal objProfile As Profile, ByVal objSeeds As List(Of FeatureBase), ByVal intCount As Integer)
            MyBase.New(New List(Of Profile) From {objProfile})
            Seeds = objSeeds
            Count = intCount
        End Sub

        Friend Overrides Function ListingSuffix() As String
            Return " count=" & Count.ToString()
        End Function
    End Class

    ''' <summary>The features of one kind, in the order they were made.</summary>
    Public MustInherit Class FeaturesBase(Of T As FeatureBase)
        Implements IEnumerable

        Friend ReadOnly Model As Model

        Friend Sub New(ByVal objModel As Model)
            Model = objModel
        End Sub

        Private Function Items() As List(Of T)
            Return Model.Document.Features.OfType(Of T)().ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Dim l As List(Of T) = Items()
                If Index < 1 OrElse Index > l.Count Then Throw New ArgumentOutOfRangeException("Index", "There is no feature " & Index & " of this kind.")
                Return l(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
        End Function
    End Class

    Public Class RevolvedProtrusions
        Inherits FeaturesBase(Of RevolvedProtrusion)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub
    End Class

    Public Class ExtrudedCutouts
        Inherits FeaturesBase(Of ExtrudedCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        Public Function AddFinite(ByVal Profile As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal ProfilePlaneSide As FeaturePropertyConstants, ByVal Depth As Double) As Object
            If Depth <= 0 Then Throw New ArgumentException("The depth must be positive.", "Depth")
            Return Model.Keep(New ExtrudedCutout(FeatureBase.ProfileOf(Profile), Depth))
        End Function

        Public Function AddThroughAll(ByVal Profile As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal ProfilePlaneSide As FeaturePropertyConstants) As Object
            Return Model.Keep(New ExtrudedCutout(FeatureBase.ProfileOf(Profile), -1))
        End Function
    End Class

    Public Class RevolvedCutouts
        Inherits FeaturesBase(Of RevolvedCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>Revolves the profile about the axis by Angle (radians). The fourth argument is recorded only.</summary>
        Public Function AddFinite(ByVal Profile As Object, ByVal RefAxis As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal KeyPointFlags As Object, ByVal Angle As Double) As Object
            Return Model.Keep(New RevolvedCutout(FeatureBase.ProfileOf(Profile), RefAxis, Angle))
        End Function
    End Class

    Public Class HelixCutouts
        Inherits FeaturesBase(Of HelixCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>Sweeps the cross sections along a helix about the axis with the given pitch and number of turns.</summary>
        Public Function AddFinite(ByVal HelixAxis As Object, ByVal AxisStart As Integer, ByVal NumberOfCrossSections As Integer, ByVal CrossSectionArray As Object,
                                  ByVal ProfileSide As FeaturePropertyConstants, ByVal Height As Double, ByVal Pitch As Double, ByVal NumberOfTurns As Double,
                                  ByVal HelixDirection As FeaturePropertyConstants) As HelixCutout
            If Not (Pitch > 0) OrElse Double.IsInfinity(Pitch) Then Throw New ArgumentException("The pitch must be positive.", "Pitch")
            If Not (NumberOfTurns > 0) OrElse Double.IsInfinity(NumberOfTurns) Then Throw New ArgumentException("The number of turns must be positive.", "NumberOfTurns")
            Return Model.Keep(New HelixCutout(Profile.ListOf(NumberOfCrossSections, CrossSectionArray), HelixAxis, Pitch, NumberOfTurns))
        End Function
    End Class

    Public Class LoftedCutouts
        Inherits FeaturesBase(Of LoftedCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>A cut lofted through the profiles in order (two or more).</summary>
        Public Function AddSimple(ByVal NumberOfCrossSections As Integer, ByVal CrossSections As Object, ByVal CrossSectionTypes As Object, ByVal Origins As Object,
                                  ByVal MaterialSide As FeaturePropertyConstants, ByVal StartExtentType As FeaturePropertyConstants, ByVal EndExtentType As FeaturePropertyConstants) As LoftedCutout
            If NumberOfCrossSections < 2 Then Throw New ArgumentException("A loft needs two or more cross sections.", "NumberOfCrossSections")
            Return Model.Keep(New LoftedCutout(Profile.ListOf(NumberOfCrossSections, CrossSections)))
        End Function
    End Class

    Public Class SweptCutouts
        Inherits FeaturesBase(Of SweptCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>A cut sweeping the cross-section profiles along the path curves.</summary>
        Public Function Add(ByVal NumberOfPaths As Integer, ByVal Paths As Object, ByVal PathTypes As Object,
                            ByVal NumberOfSections As Integer, ByVal Sections As Object, ByVal SectionTypes As Object, ByVal Origins As Object, ByVal SegmentMaps As Object,
                            ByVal MaterialSide As FeaturePropertyConstants, ByVal StartExtentType As FeaturePropertyConstants, ByVal StartExtentDistance As Double, ByVal StartSurface As Object,
                            ByVal EndExtentType As FeaturePropertyConstants, ByVal EndExtentDistance As Double) As SweptCutout
            Dim a As Array = TryCast(Paths, Array)
            If NumberOfPaths < 1 OrElse a Is Nothing OrElse a.Length < NumberOfPaths Then Throw New ArgumentException("The paths are missing.", "Paths")
            Dim pathList As New List(Of Object)
            For i As Integer = 0 To NumberOfPaths - 1
                Dim o As Object = a.GetValue(a.GetLowerBound(0) + i)
                If Not (TypeOf o Is KeyPointCurve OrElse TypeOf o Is Edge) Then Throw New ArgumentException("Path " & (i + 1) & " is not a curve.", "Paths")
                pathList.Add(o)
            Next
            Return Model.Keep(New SweptCutout(Profile.ListOf(NumberOfSections, Sections), pathList))
        End Function
    End Class

    Public Class Patterns
        Inherits FeaturesBase(Of Pattern)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>Patterns the features by the 2-D pattern drawn in Profile; the count is that pattern's.</summary>
        Public Function Add(ByVal NumberOfFeatures As Integer, ByVal FeatureArray As Object, ByVal Profile As Object, ByVal PatternType As PatternTypeConstants) As Pattern
            Dim p As Profile = FeatureBase.ProfileOf(Profile)
            Dim a As Array = TryCast(FeatureArray, Array)
            If NumberOfFeatures < 1 OrElse a Is Nothing OrElse a.Length < NumberOfFeatures Then Throw New ArgumentException("The features are missing.", "FeatureArray")
            Dim seeds As New List(Of FeatureBase)
            For i As Integer = 0 To NumberOfFeatures - 1
                Dim f As FeatureBase = TryCast(a.GetValue(a.GetLowerBound(0) + i), FeatureBase)
                If f Is Nothing OrElse Not Model.Document.Features.Contains(f) Then Throw New ArgumentException("Entry " & (i + 1) & " is not a feature of this part.", "FeatureArray")
                seeds.Add(f)
            Next
            Dim intCount As Integer
            If p.CircularPatterns2d.Items.Count > 0 Then
                intCount = p.CircularPatterns2d.Items(0).Count
            ElseIf p.RectangularPatterns2d.Items.Count > 0 Then
                intCount = p.RectangularPatterns2d.Items(0).Count
            Else
                Throw New ArgumentException("The profile holds no 2-D pattern.", "Profile")
            End If
            Return Model.Keep(New Pattern(p, seeds, intCount))
        End Function
    End Class

#End Region

End Namespace
