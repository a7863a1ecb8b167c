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

        Friend Sub New()
            MyBase.New("Part")
            Models = New Models(Me)
            ProfileSets = New ProfileSets(Me)
            Sketches = New ProfileSets(Me)
        End Sub

        Public Property ComponentName As String = ""

        Public ReadOnly Property RefPlanes As New RefPlanes

        ''' <summary>The axes made by Profile.SetAxisOfRevolution, in order.</summary>
        Public ReadOnly Property RefAxes As New RefAxes

        Public ReadOnly Property Models As Models

        Public ReadOnly Property ProfileSets As ProfileSets

        ''' <summary>The part's sketches (the API's Sketchs): made and used like profile sets.</summary>
        Public ReadOnly Property Sketches As ProfileSets

        Public ReadOnly Property Constructions As New Constructions

        Public ReadOnly Property CoordinateSystems As New CoordinateSystems

        ''' <summary>The profile being edited: the newest one, unless it has been ended; else Nothing.</summary>
        Public Overrides ReadOnly Property ActiveSketch As Object
            Get
                If AllProfiles.Count = 0 OrElse AllProfiles.Last().Ended Then Return Nothing
                Return AllProfiles.Last()
            End Get
        End Property

        Friend Overrides Sub AddListing(ByVal lines As List(Of String))
            For Each p As Profile In AllProfiles
                lines.Add("Sketch: " & p.Name & " elements=" & p.Elements.Count.ToString() & " closed=" & p.IsClosed().ToString())
            Next
            For Each f As FeatureBase In Features
                lines.Add("Feature: " & f.GetType().Name & " " & f.Name & f.ListingSuffix())
            Next
            For Each p As RefPlane In RefPlanes.Items.Skip(3)
                lines.Add("RefPlane: " & p.Name)
            Next
            For Each c As KeyPointCurve In Constructions.KeyPointCurves.Items
                lines.Add("KeyPointCurve: " & c.Name & " points=" & (c.Points.Length \ 3).ToString())
            Next
        End Sub

    End Class

#End Region

#Region "Reference planes and axes"

    ''' <summary>A plane with an origin, two in-plane axes U and V, and the normal N = U x V.</summary>
    Public Class RefPlane
        Friend ReadOnly Name As String
        Friend ReadOnly Origin As V3, U As V3, V As V3, N As V3

        Friend Sub New(ByVal strName As String, ByVal o As V3, ByVal uAxis As V3, ByVal vAxis As V3)
            Name = strName
            Origin = o
            U = uAxis.Unit()
            V = vAxis.Unit()
            N = U.Cross(V).Unit()
        End Sub

        Public Property Visible As Boolean = True
    End Class

    ''' <summary>
    ''' The part's planes: 1 Top (normal Z), 2 Right (normal X), 3 Front (normal Y), then the planes
    ''' added, in order.
    ''' </summary>
    Public Class RefPlanes
        Inherits ItemList(Of RefPlane)

        Friend Sub New()
            Keep(New RefPlane("Top Plane", New V3(0, 0, 0), New V3(1, 0, 0), New V3(0, 1, 0)))
            Keep(New RefPlane("Right Plane", New V3(0, 0, 0), New V3(0, 1, 0), New V3(0, 0, 1)))
            Keep(New RefPlane("Front Plane", New V3(0, 0, 0), New V3(1, 0, 0), New V3(0, 0, -1)))
        End Sub

        ''' <summary>A plane parallel to ParentPlane, Distance along its normal (igNormalSide) or against it.</summary>
        Public Function AddParallelByDistance(ByVal ParentPlane As Object, ByVal Distance As Double, ByVal NormalSide As ReferenceElementConstants) As RefPlane
            Dim parent As RefPlane = ParentPlane
            Dim dblSign As Double = If(NormalSide = ReferenceElementConstants.igReverseNormalSide, -1.0, 1.0)
            Return Added(parent.Origin + parent.N * (Distance * dblSign), parent.U, parent.V)
        End Function

        ''' <summary>
        ''' ParentPlane turned by Angle (radians; igReverseNormalSide turns the other way) about the
        ''' pivot: the line where a pivot plane meets the parent, or a pivot axis.
        ''' </summary>
        Public Function AddAngularByAngle(ByVal ParentPlane As Object, ByVal Angle As Double, ByVal NormalSide As ReferenceElementConstants,
                                          ByVal Pivot As Object, ByVal PivotOrigin As ReferenceElementConstants, ByVal Local As Object) As RefPlane
            Dim parent As RefPlane = ParentPlane
            Dim ptAxis As V3, dirAxis As V3
            If TypeOf Pivot Is RefPlane Then
                Dim other As RefPlane = Pivot
                dirAxis = parent.N.Cross(other.N)
                Dim c1 As Double = parent.N.Dot(parent.Origin), c2 As Double = other.N.Dot(other.Origin)
                ptAxis = (other.N.Cross(dirAxis) * c1 + dirAxis.Cross(parent.N) * c2) * (1.0 / dirAxis.Dot(dirAxis))
            Else
                DirectCast(Pivot, RefAxis).GetLine(ptAxis, dirAxis)
            End If
            dirAxis = dirAxis.Unit()
            Dim a As Double = If(NormalSide = ReferenceElementConstants.igReverseNormalSide, -Angle, Angle)
            Return Added(ptAxis + (parent.Origin - ptAxis).Rotated(dirAxis, a), parent.U.Rotated(dirAxis, a), parent.V.Rotated(dirAxis, a))
        End Function

        ''' <summary>
        ''' The plane through three points, each a key point (start, middle or end) of an edge. The
        ''' origin is the first point and U points to the second.
        ''' </summary>
        Public Function AddBy3Points(ByVal NumberOfPoints As Integer, ByVal Edges As Object, ByVal KeyPoints As Object, ByVal Local As Object) As RefPlane
            Dim aEdges As Array = Edges, aKeys As Array = KeyPoints
            Dim pts(2) As V3
            For i As Integer = 0 To 2
                pts(i) = DirectCast(aEdges.GetValue(i), Edge).PointAt(aKeys.GetValue(i))
            Next
            Dim u As V3 = pts(1) - pts(0)
            Return Added(pts(0), u, u.Cross(pts(2) - pts(0)).Cross(u))
        End Function

        Private Function Added(ByVal o As V3, ByVal u As V3, ByVal v As V3) As RefPlane
            Return Keep(New RefPlane("RefPlane" & (Items.Count + 1).ToString(), o, u, v))
        End Function
    End Class

    ''' <summary>An axis made from a sketch line by Profile.SetAxisOfRevolution.</summary>
    Public Class RefAxis
        Friend ReadOnly Line As Line2d

        Friend Sub New(ByVal strName As String, ByVal objLine As Line2d)
            Name = strName
            Line = objLine
        End Sub

        Public ReadOnly Property Name As String
        Public Property Visible As Boolean = True

        ''' <summary>A point of the axis and its direction, in model space.</summary>
        Friend Sub GetLine(ByRef pt As V3, ByRef dir As V3)
            pt = Line.Owner.To3D(Line.StartXY)
            dir = Line.Owner.To3D(Line.EndXY) - pt
        End Sub
    End Class

    Public Class RefAxes
        Inherits ItemList(Of RefAxis)
    End Class

#End Region

#Region "Profiles"

    ''' <summary>The part's profile sets (and sketches): each new one holds profiles.</summary>
    Public Class ProfileSets
        Private ReadOnly m_Doc As PartDocument

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        Public Function Add() As ProfileSet
            Return New ProfileSet(m_Doc)
        End Function
    End Class

    Public Class ProfileSet
        Friend Sub New(ByVal doc As PartDocument)
            Profiles = New Profiles(doc)
        End Sub

        Public ReadOnly Property Profiles As Profiles
    End Class

    Public Class Profiles
        Private ReadOnly m_Doc As PartDocument

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        ''' <summary>A new empty profile on the reference plane. Without a plane there is no profile.</summary>
        Public Function Add(ByVal pRefPlaneDisp As Object) As Profile
            If Not TypeOf pRefPlaneDisp Is RefPlane Then Throw New ArgumentException("A profile needs a reference plane.", "pRefPlaneDisp")
            m_Doc.AllProfiles.Add(New Profile(m_Doc, pRefPlaneDisp, "Sketch" & (m_Doc.AllProfiles.Count + 1).ToString()))
            Return m_Doc.AllProfiles.Last()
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

        Friend Sub New(ByVal doc As PartDocument, ByVal objPlane As RefPlane, ByVal strName As String)
            Document = doc
            Plane = objPlane
            Name = strName
            Lines2d = New Lines2d(Me)
            Arcs2d = New Arcs2d(Me)
            Circles2d = New Circles2d(Me)
            BSplineCurves2d = New BSplineCurves2d(Me)
        End Sub

        Public Property Name As String
        Public Property Visible As Boolean = True
        Public ReadOnly Property Lines2d As Lines2d
        Public ReadOnly Property Arcs2d As Arcs2d
        Public ReadOnly Property Circles2d As Circles2d
        Public ReadOnly Property BSplineCurves2d As BSplineCurves2d
        Public ReadOnly Property Relations2d As New Relations2d
        Public ReadOnly Property Dimensions As New Dimensions
        Public ReadOnly Property CircularPatterns2d As New CircularPatterns2d
        Public ReadOnly Property RectangularPatterns2d As New RectangularPatterns2d

        ''' <summary>Projects a model point onto the profile's plane, giving its sketch coordinates.</summary>
        Public Sub Convert3DCoordinate(ByVal x3d As Double, ByVal y3d As Double, ByVal z3d As Double, ByRef x2d As Double, ByRef y2d As Double)
            Dim d As V3 = New V3(x3d, y3d, z3d) - Plane.Origin
            x2d = d.Dot(Plane.U)
            y2d = d.Dot(Plane.V)
        End Sub

        ''' <summary>Makes the line the axis of revolution (it stops counting as profile geometry) and returns the axis.</summary>
        Public Function SetAxisOfRevolution(ByVal LineForAxis As Object) As RefAxis
            If TypeOf LineForAxis Is RefAxis Then Return LineForAxis
            Dim l As Line2d = LineForAxis
            If l.Owner Is Me Then l.IsAxis = True
            Return Document.RefAxes.Keep(New RefAxis("RefAxis" & (Document.RefAxes.Count + 1).ToString(), l))
        End Function

        ''' <summary>Ends editing. Returns 0 when the profile is closed and 1 when it is not.</summary>
        Public Function [End](ByVal ValidationCriteria As SolidEdgeConstants.ProfileValidationConstants) As Integer
            Ended = True
            Return If(IsClosed(), 0, 1)
        End Function

        ''' <summary>The model point of a sketch point (x, y).</summary>
        Friend Function To3D(ByVal xy As Double()) As V3
            Return Plane.Origin + Plane.U * xy(0) + Plane.V * xy(1)
        End Function

        ''' <summary>
        ''' True when the profile has non-construction elements and each end of each of them meets
        ''' an end of another one (within 1e-7 of the sketch's size, at least 1e-7 m). Circles have
        ''' no ends; an arc or a curve may also close on itself.
        ''' </summary>
        Friend Function IsClosed() As Boolean
            Dim items As List(Of SketchElement2d) = Elements.FindAll(Function(e) Not e.IsConstruction)
            If items.Count = 0 Then Return False
            Dim tol As Double = 0.0000001 * Math.Max(1.0, items.Max(Function(e) {e.StartXY(0), e.StartXY(1), e.EndXY(0), e.EndXY(1)}.Max(Function(c) Math.Abs(c))))
            Dim ends As List(Of SketchElement2d) = items.FindAll(Function(e) Not TypeOf e Is Circle2d)
            For Each e As SketchElement2d In ends
                For Each p As Double() In {e.StartXY, e.EndXY}
                    If Not ends.Exists(Function(o) o IsNot e AndAlso (Near(p, o.StartXY, tol) OrElse Near(p, o.EndXY, tol))) AndAlso
                       (TypeOf e Is Line2d OrElse Not Near(e.StartXY, e.EndXY, tol)) Then Return False
                Next
            Next
            Return True
        End Function

        Private Shared Function Near(ByVal a As Double(), ByVal b As Double(), ByVal tol As Double) As Boolean
            Return Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2) <= tol
        End Function

        ''' <summary>The profiles given to a feature: the first intCount entries of the array.</summary>
        Friend Shared Function ListOf(ByVal intCount As Integer, ByVal objArray As Object) As List(Of Profile)
            Return DirectCast(objArray, IEnumerable).Cast(Of Profile)().Take(intCount).ToList()
        End Function
    End Class

#End Region

#Region "Constructions"

    Public Class Constructions
        Friend Sub New()
        End Sub

        Public ReadOnly Property KeyPointCurves As New KeyPointCurves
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
    End Class

    Public Class KeyPointCurves
        Friend ReadOnly Items As New List(Of KeyPointCurve)

        ''' <summary>A curve through the first NumberOfPoints points (x, y, z triples) of Points.</summary>
        Public Function AddEx(ByVal NumberOfPoints As Integer, ByVal PointTypes As Object, ByVal Contexts As Object, ByVal KeyPointTypes As Object, ByVal Points As Object,
                              ByVal StartCondition As KeypointEndConditionConstants, ByVal EndCondition As KeypointEndConditionConstants) As KeyPointCurve
            Dim values As Double() = DirectCast(Points, IEnumerable).Cast(Of Object)().Take(NumberOfPoints * 3).Select(Function(v) CDbl(v)).ToArray()
            Items.Add(New KeyPointCurve("KeyPointCurve" & (Items.Count + 1).ToString(), values))
            Return Items.Last()
        End Function
    End Class

    ''' <summary>A coordinate system at a point, turned about X, then Y, then Z (radians).</summary>
    Public Class CoordinateSystem
        Private ReadOnly m_Origin As V3
        Private ReadOnly m_Axes As V3()

        Friend Sub New(ByVal o As V3, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double)
            m_Origin = o
            Dim basis As V3() = {New V3(1, 0, 0), New V3(0, 1, 0), New V3(0, 0, 1)}
            m_Axes = basis.Select(Function(b) b.Rotated(basis(0), rx).Rotated(basis(1), ry).Rotated(basis(2), rz)).ToArray()
        End Sub

        Public Property Visible As Boolean = True

        ''' <summary>The edge of an axis: from the origin one unit along it.</summary>
        Public Function Item(ByVal Index As CoordinateSystemFeatureConstants) As Object
            Return New Edge(m_Origin, m_Origin + m_Axes(Index - 1))
        End Function
    End Class

    Public Class CoordinateSystems
        Friend Sub New()
        End Sub

        Public Function Add(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double) As CoordinateSystem
            Return New CoordinateSystem(New V3(x, y, z), rx, ry, rz)
        End Function
    End Class

#End Region

#Region "Models and features"

    ''' <summary>The part's models: none until the first protrusion, then one.</summary>
    Public Class Models
        Private ReadOnly m_Doc As PartDocument

        Friend Sub New(ByVal doc As PartDocument)
            m_Doc = doc
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Model
            Get
                If m_Doc.TheModel Is Nothing Then Throw New ArgumentOutOfRangeException("Index", "The part has no model yet.")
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
            Body = New Body(Me)
            RevolvedProtrusions = New RevolvedProtrusions(Me)
            ExtrudedProtrusions = New ExtrudedProtrusions(Me)
            ExtrudedCutouts = New ExtrudedCutouts(Me)
            RevolvedCutouts = New RevolvedCutouts(Me)
            HelixCutouts = New HelixCutouts(Me)
            LoftedCutouts = New LoftedCutouts(Me)
            SweptCutouts = New SweptCutouts(Me)
            Patterns = New Patterns(Me)
        End Sub

        Public Property Name As String = "Model1"
        Public ReadOnly Property Body As Body
        Public ReadOnly Property RevolvedProtrusions As RevolvedProtrusions
        Public ReadOnly Property ExtrudedProtrusions As ExtrudedProtrusions
        Public ReadOnly Property ExtrudedCutouts As ExtrudedCutouts
        Public ReadOnly Property RevolvedCutouts As RevolvedCutouts
        Public ReadOnly Property HelixCutouts As HelixCutouts
        Public ReadOnly Property LoftedCutouts As LoftedCutouts
        Public ReadOnly Property SweptCutouts As SweptCutouts
        Public ReadOnly Property Patterns As Patterns

        ''' <summary>Adds a feature to the part's list, giving it a default name such as "ExtrudedCutout2".</summary>
        Friend Function Keep(Of T As FeatureBase)(ByVal f As T) As T
            f.Name = f.GetType().Name & (Document.Features.Where(Function(x) x.GetType() Is f.GetType()).Count() + 1).ToString()
            Document.Features.Add(f)
            Return f
        End Function
    End Class

    ''' <summary>What the features share: a name, the profiles they came from, and their side faces.</summary>
    Public MustInherit Class FeatureBase
        Friend ReadOnly Profiles As List(Of Profile)

        Friend Sub New(ByVal objProfiles As List(Of Profile))
            Profiles = objProfiles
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
        Protected Function RevolvedFaces(ByVal objAxis As RefAxis) As List(Of Face)
            Dim ptAxis As V3, dirAxis As V3
            objAxis.GetLine(ptAxis, dirAxis)
            dirAxis = dirAxis.Unit()
            Dim result As New List(Of Face)
            For Each l As Line2d In RegionElements().OfType(Of Line2d)()
                Dim p1 As V3 = l.Owner.To3D(l.StartXY), p2 As V3 = l.Owner.To3D(l.EndXY)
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
        Friend ReadOnly Axis As RefAxis
        Friend ReadOnly Angle As Double

        Friend Sub New(ByVal objProfiles As List(Of Profile), ByVal objAxis As RefAxis, ByVal dblAngle As Double)
            MyBase.New(objProfiles)
            Axis = objAxis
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
                Return New Edges(RegionElements().Select(Function(e) New Edge(e.Owner.To3D(e.StartXY), e.Owner.To3D(e.EndXY))).ToList())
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
        Friend ReadOnly Axis As RefAxis
        Friend ReadOnly Angle As Double

        Friend Sub New(ByVal objProfile As Profile, ByVal objAxis As RefAxis, ByVal dblAngle As Double)
            MyBase.New(New List(Of Profile) From {objProfile})
            Axis = objAxis
            Angle = dblAngle
        End Sub

        Friend Overrides Function SideFaceList() As List(Of Face)
            Return RevolvedFaces(Axis)
        End Function
    End Class

    Public Class HelixCutout
        Inherits FeatureBase
        Friend ReadOnly Axis As RefAxis
        Friend ReadOnly Pitch As Double, Turns As Double
        Friend ReadOnly Direction As FeaturePropertyConstants

        Friend Sub New(ByVal objProfiles As List(Of Profile), ByVal objAxis As RefAxis, ByVal dblPitch As Double, ByVal dblTurns As Double, ByVal intDirection As FeaturePropertyConstants)
            MyBase.New(objProfiles)
            Axis = objAxis
            Pitch = dblPitch : Turns = dblTurns
            Direction = intDirection
        End Sub

        ''' <summary>The hand of the helix: igRight or igLeft.</summary>
        Friend Overrides Function ListingSuffix() As String
            Return " hand=" & Direction.ToString()
        End Function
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
        Friend ReadOnly Drawn As SolidEdgeFrameworkSupport.Pattern2d

        Friend Sub New(ByVal objProfile As Profile, ByVal objSeeds As List(Of FeatureBase), ByVal objDrawn As SolidEdgeFrameworkSupport.Pattern2d)
            MyBase.New(New List(Of Profile) From {objProfile})
            Seeds = objSeeds
            Drawn = objDrawn
        End Sub

        Friend Overrides Function ListingSuffix() As String
            Return " count=" & Drawn.Count.ToString() & If(Drawn.Step <> 0, " step=" & Listing.Num(Drawn.Step), "")
        End Function
    End Class

    ''' <summary>The features of one kind, in the order they were made.</summary>
    Public MustInherit Class FeaturesBase(Of T As FeatureBase)
        Friend ReadOnly Model As Model

        Friend Sub New(ByVal objModel As Model)
            Model = objModel
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Model.Document.Features.OfType(Of T)().Count()
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return Model.Document.Features.OfType(Of T)().ElementAt(Index - 1)
            End Get
        End Property
    End Class

    Public Class RevolvedProtrusions
        Inherits FeaturesBase(Of RevolvedProtrusion)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub
    End Class

    Public Class ExtrudedProtrusions
        Inherits FeaturesBase(Of ExtrudedProtrusion)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        Public Function AddFinite(ByVal Profile As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal ProfilePlaneSide As FeaturePropertyConstants, ByVal Depth As Double) As ExtrudedProtrusion
            Return Model.Keep(New ExtrudedProtrusion(New List(Of Profile) From {Profile}, Depth))
        End Function
    End Class

    Public Class ExtrudedCutouts
        Inherits FeaturesBase(Of ExtrudedCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        Public Function AddFinite(ByVal Profile As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal ProfilePlaneSide As FeaturePropertyConstants, ByVal Depth As Double) As Object
            Return Model.Keep(New ExtrudedCutout(Profile, Depth))
        End Function

        Public Function AddThroughAll(ByVal Profile As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal ProfilePlaneSide As FeaturePropertyConstants) As Object
            Return Model.Keep(New ExtrudedCutout(Profile, -1))
        End Function
    End Class

    Public Class RevolvedCutouts
        Inherits FeaturesBase(Of RevolvedCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>Revolves the profile about the axis by Angle (radians). The fourth argument (KeyPointFlags) is not used.</summary>
        Public Function AddFinite(ByVal Profile As Object, ByVal RefAxis As Object, ByVal ProfileSide As FeaturePropertyConstants, ByVal KeyPointFlags As Object, ByVal Angle As Double) As Object
            Return Model.Keep(New RevolvedCutout(Profile, RefAxis, Angle))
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
            Return Model.Keep(New HelixCutout(Profile.ListOf(NumberOfCrossSections, CrossSectionArray), HelixAxis, Pitch, NumberOfTurns, HelixDirection))
        End Function
    End Class

    Public Class LoftedCutouts
        Inherits FeaturesBase(Of LoftedCutout)

        Friend Sub New(ByVal objModel As Model)
            MyBase.New(objModel)
        End Sub

        ''' <summary>A cut lofted through the profiles in order.</summary>
        Public Function AddSimple(ByVal NumberOfCrossSections As Integer, ByVal CrossSections As Object, ByVal CrossSectionTypes As Object, ByVal Origins As Object,
                                  ByVal MaterialSide As FeaturePropertyConstants, ByVal StartExtentType As FeaturePropertyConstants, ByVal EndExtentType As FeaturePropertyConstants) As LoftedCutout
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
            Dim pathList As List(Of Object) = DirectCast(Paths, IEnumerable).Cast(Of Object)().Take(NumberOfPaths).ToList()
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
            Dim p As SolidEdgePart.Profile = Profile
            Dim drawn As Pattern2d = p.CircularPatterns2d.Items.Concat(p.RectangularPatterns2d.Items).FirstOrDefault()
            If drawn Is Nothing Then Throw New ArgumentException("The profile holds no 2-D pattern.", "Profile")
            Dim seeds As List(Of FeatureBase) = DirectCast(FeatureArray, IEnumerable).Cast(Of Object)().Take(NumberOfFeatures).OfType(Of FeatureBase)().ToList()
            Return Model.Keep(New Pattern(p, seeds, drawn))
        End Function
    End Class

#End Region

End Namespace
