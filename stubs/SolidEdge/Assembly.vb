' Stand-in for the Solid Edge COM API (namespace SolidEdgeAssembly): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports SolidEdgeFramework

Namespace SolidEdgeAssembly

    Public Enum Relation3dGearTypeConstants
        igRelation3dGearTypeRotaryRotary = 1
    End Enum

    Public Enum Relation3dGearRatioTypeConstants
        igRelation3dGearRatioTypeNumberOfTurns = 1
    End Enum

    ''' <summary>An assembly: occurrences of saved documents and the 3-D relations between them.</summary>
    Public Class AssemblyDocument
        Inherits SolidEdgeDocument

        Private ReadOnly m_Occurrences As Occurrences
        Private ReadOnly m_Relations As New Relations3d

        Friend Sub New()
            MyBase.New("Assembly")
            m_Occurrences = New Occurrences(Me)
        End Sub

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Assembly"
            End Get
        End Property

        Public ReadOnly Property Occurrences As Occurrences
            Get
                Return m_Occurrences
            End Get
        End Property

        Public ReadOnly Property Relations3d As Relations3d
            Get
                Return m_Relations
            End Get
        End Property

        ''' <summary>An entity of an occurrence's document, seen in this assembly.</summary>
        Public Function CreateReference(ByVal Occurrence As Object, ByVal Entity As Object) As Object
            Dim occ As Occurrence = TryCast(Occurrence, Occurrence)
            If occ Is Nothing OrElse Not m_Occurrences.Items.Contains(occ) Then Throw New ArgumentException("The occurrence is not in this assembly.", "Occurrence")
            If Entity Is Nothing Then Throw New ArgumentNullException("Entity")
            Return New Reference(occ, Entity)
        End Function

        Friend Overrides Sub AddListing(ByVal lines As List(Of String))
            For Each occ As Occurrence In m_Occurrences.Items
                Dim blnGrounded As Boolean = False
                For Each r As Object In m_Relations.Items
                    If TypeOf r Is GroundRelation3d AndAlso DirectCast(r, GroundRelation3d).Occurrence Is occ Then blnGrounded = True
                Next
                lines.Add("Occurrence: " & occ.Name & " file=" & occ.OccurrenceFileName &
                          " at=(" & Listing.Num(occ.Position.X) & "," & Listing.Num(occ.Position.Y) & "," & Listing.Num(occ.Position.Z) & ")" &
                          " grounded=" & blnGrounded.ToString())
            Next
            For Each r As Object In m_Relations.Items
                lines.Add("Relation: " & DirectCast(r, Relation3dBase).KindName)
            Next
        End Sub

    End Class

    Public Class Occurrences
        Implements IEnumerable

        Private ReadOnly m_Assembly As AssemblyDocument
        Friend ReadOnly Items As New List(Of Occurrence)

        Friend Sub New(ByVal asm As AssemblyDocument)
            m_Assembly = asm
        End Sub

        ''' <summary>
        ''' Places the document saved under this path at the origin. The first occurrence of an
        ''' assembly is grounded. A path that was not saved in this session but exists on disk gives
        ''' an occurrence with no document; a path that does not exist throws.
        ''' </summary>
        Public Function AddByFilename(ByVal OccurrenceFileName As String) As Occurrence
            Dim doc As SolidEdgeDocument = Session.FindSaved(OccurrenceFileName)
            If doc Is Nothing AndAlso Not File.Exists(OccurrenceFileName) Then
                Throw New FileNotFoundException("The file " & OccurrenceFileName & " was not found.", OccurrenceFileName)
            End If
            Dim strFile As String = Session.FileNameOf(OccurrenceFileName)
            Dim n As Integer = 1
            For Each o As Occurrence In Items
                If String.Equals(Session.FileNameOf(o.OccurrenceFileName), strFile, StringComparison.OrdinalIgnoreCase) Then n += 1
            Next
            Dim occ As New Occurrence(strFile & ":" & n.ToString(), OccurrenceFileName, doc)
            Items.Add(occ)
            If Items.Count = 1 Then m_Assembly.Relations3d.Items.Add(New GroundRelation3d(m_Assembly.Relations3d, occ))
            Return occ
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>An occurrence by 1-based position or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Occurrence
            Get
                If TypeOf Index Is String Then
                    For Each o As Occurrence In Items
                        If String.Equals(o.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return o
                    Next
                    Throw New ArgumentException("There is no occurrence named " & CStr(Index) & ".", "Index")
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(i - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A placed document: its position (translation) and orientation (rotation matrix rows).</summary>
    Public Class Occurrence
        Private ReadOnly m_Name As String
        Private ReadOnly m_FileName As String
        Private ReadOnly m_Document As Object
        Friend Position As New V3(0, 0, 0)
        ''' <summary>The images of the document's X, Y and Z axes.</summary>
        Friend Axes As V3() = {New V3(1, 0, 0), New V3(0, 1, 0), New V3(0, 0, 1)}

        Friend Sub New(ByVal strName As String, ByVal strFile As String, ByVal objDocument As Object)
            m_Name = strName
            m_FileName = strFile
            m_Document = objDocument
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property OccurrenceFileName As String
            Get
                Return m_FileName
            End Get
        End Property

        ''' <summary>The document placed (Nothing when its file was not made in this session).</summary>
        Public ReadOnly Property OccurrenceDocument As Object
            Get
                Return m_Document
            End Get
        End Property

        ''' <summary>Moves the occurrence by (dx, dy, dz).</summary>
        Public Sub Move(ByVal DeltaX As Double, ByVal DeltaY As Double, ByVal DeltaZ As Double)
            Position = Position + New V3(DeltaX, DeltaY, DeltaZ)
        End Sub

        ''' <summary>Turns the occurrence by Angle (radians) about the axis through (x1, y1, z1) and (x2, y2, z2).</summary>
        Public Sub Rotate(ByVal AxisPoint1X As Double, ByVal AxisPoint1Y As Double, ByVal AxisPoint1Z As Double,
                          ByVal AxisPoint2X As Double, ByVal AxisPoint2Y As Double, ByVal AxisPoint2Z As Double, ByVal Angle As Double)
            If Angle = 0 Then Return
            Dim p As New V3(AxisPoint1X, AxisPoint1Y, AxisPoint1Z)
            Dim k As V3 = (New V3(AxisPoint2X, AxisPoint2Y, AxisPoint2Z) - p).Unit()
            Position = p + (Position - p).Rotated(k, Angle)
            For i As Integer = 0 To 2
                Axes(i) = Axes(i).Rotated(k, Angle)
            Next
        End Sub
    End Class

    ''' <summary>What the 3-D relations share: the kind named in the listing and the collection they are in.</summary>
    Public MustInherit Class Relation3dBase
        Friend ReadOnly Owner As Relations3d

        Friend Sub New(ByVal objOwner As Relations3d)
            Owner = objOwner
        End Sub

        Friend MustOverride ReadOnly Property KindName As String
    End Class

    ''' <summary>Fixes an occurrence where it is.</summary>
    Public Class GroundRelation3d
        Inherits Relation3dBase
        Friend ReadOnly Occurrence As Occurrence

        Friend Sub New(ByVal objOwner As Relations3d, ByVal occ As Occurrence)
            MyBase.New(objOwner)
            Occurrence = occ
        End Sub

        Friend Overrides ReadOnly Property KindName As String
            Get
                Return "Ground"
            End Get
        End Property

        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>Two cylinders or axes turning together at the ratio RatioValue1 : RatioValue2.</summary>
    Public Class GearRelation3d
        Inherits Relation3dBase
        Friend ReadOnly Reference1 As Reference, Reference2 As Reference
        Friend ReadOnly RatioValue1 As Double, RatioValue2 As Double

        Friend Sub New(ByVal objOwner As Relations3d, ByVal r1 As Reference, ByVal r2 As Reference, ByVal v1 As Double, ByVal v2 As Double)
            MyBase.New(objOwner)
            Reference1 = r1 : Reference2 = r2
            RatioValue1 = v1 : RatioValue2 = v2
        End Sub

        Friend Overrides ReadOnly Property KindName As String
            Get
                Return "Gear"
            End Get
        End Property
    End Class

    ''' <summary>Two planes made coplanar.</summary>
    Public Class PlanarRelation3d
        Inherits Relation3dBase
        Friend ReadOnly Reference1 As Reference, Reference2 As Reference

        Friend Sub New(ByVal objOwner As Relations3d, ByVal r1 As Reference, ByVal r2 As Reference)
            MyBase.New(objOwner)
            Reference1 = r1 : Reference2 = r2
        End Sub

        Friend Overrides ReadOnly Property KindName As String
            Get
                Return "Planar"
            End Get
        End Property
    End Class

    Public Class Relations3d
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of Relation3dBase)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>The relation at a 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(Index - 1)
            End Get
        End Property

        ''' <summary>A gear relation between two references to cylindrical faces or axes.</summary>
        Public Function AddGear(ByVal Object1 As Object, ByVal Object2 As Object, ByVal GearType As Relation3dGearTypeConstants, ByVal RatioType As Relation3dGearRatioTypeConstants,
                                ByVal RatioValue1 As Double, ByVal RatioValue2 As Double, ByVal Reverse As Boolean) As GearRelation3d
            Dim r1 As Reference = RotaryOf(Object1), r2 As Reference = RotaryOf(Object2)
            If RatioValue1 <= 0 OrElse RatioValue2 <= 0 Then Throw New ArgumentException("The ratio values must be positive.")
            Dim g As New GearRelation3d(Me, r1, r2, RatioValue1, RatioValue2)
            Items.Add(g)
            Return g
        End Function

        ''' <summary>A planar relation between two references to planes or planar faces.</summary>
        Public Function AddPlanar(ByVal Object1 As Object, ByVal Object2 As Object, ByVal NormalsAligned As Boolean, ByVal ConstrainingPoint1 As Object, ByVal ConstrainingPoint2 As Object) As PlanarRelation3d
            Dim p As New PlanarRelation3d(Me, PlanarOf(Object1), PlanarOf(Object2))
            Items.Add(p)
            Return p
        End Function

        Private Shared Function RotaryOf(ByVal o As Object) As Reference
            Dim r As Reference = TryCast(o, Reference)
            If r IsNot Nothing Then
                If TypeOf r.Entity Is SolidEdgePart.RefAxis Then Return r
                Dim f As SolidEdgeGeometry.Face = TryCast(r.Entity, SolidEdgeGeometry.Face)
                If f IsNot Nothing AndAlso TypeOf f.Geometry Is SolidEdgeGeometry.Cylinder Then Return r
            End If
            Throw New ArgumentException("A gear relation needs references to cylindrical faces or axes.")
        End Function

        Private Shared Function PlanarOf(ByVal o As Object) As Reference
            Dim r As Reference = TryCast(o, Reference)
            If r IsNot Nothing Then
                If TypeOf r.Entity Is SolidEdgePart.RefPlane Then Return r
                Dim f As SolidEdgeGeometry.Face = TryCast(r.Entity, SolidEdgeGeometry.Face)
                If f IsNot Nothing AndAlso TypeOf f.Geometry Is SolidEdgeGeometry.Plane Then Return r
            End If
            Throw New ArgumentException("A planar relation needs references to planes or planar faces.")
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
