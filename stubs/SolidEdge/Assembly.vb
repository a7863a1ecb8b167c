' Stand-in for the Solid Edge COM API (namespace SolidEdgeAssembly): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API.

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

        Friend Sub New()
            MyBase.New("Assembly")
            Occurrences = New Occurrences(Me)
        End Sub

        Public ReadOnly Property Occurrences As Occurrences

        Public ReadOnly Property Relations3d As New Relations3d

        ''' <summary>An entity of an occurrence's document, seen in this assembly.</summary>
        Public Function CreateReference(ByVal Occurrence As Object, ByVal Entity As Object) As Object
            Return New Reference(Occurrence, Entity)
        End Function

        Friend Overrides Sub AddListing(ByVal lines As List(Of String))
            For Each occ As Occurrence In Occurrences.Items
                Dim blnGrounded As Boolean = Relations3d.Items.Exists(Function(r) TypeOf r Is GroundRelation3d AndAlso DirectCast(r, GroundRelation3d).Occurrence Is occ)
                lines.Add("Occurrence: " & occ.Name & " file=" & occ.OccurrenceFileName &
                          " at=(" & Listing.Num(occ.Position.X) & "," & Listing.Num(occ.Position.Y) & "," & Listing.Num(occ.Position.Z) & ")" &
                          " grounded=" & blnGrounded.ToString())
            Next
            For Each r As Relation3dBase In Relations3d.Items
                lines.Add("Relation: " & r.KindName)
            Next
        End Sub

    End Class

    Public Class Occurrences
        Inherits ItemList(Of Occurrence)

        Private ReadOnly m_Assembly As AssemblyDocument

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
            Dim n As Integer = 1 + Items.FindAll(Function(o) String.Equals(Session.FileNameOf(o.OccurrenceFileName), strFile, StringComparison.OrdinalIgnoreCase)).Count
            Dim occ As Occurrence = Keep(New Occurrence(strFile & ":" & n.ToString(), OccurrenceFileName, doc))
            If Items.Count = 1 Then m_Assembly.Relations3d.Keep(New GroundRelation3d(m_Assembly.Relations3d, occ))
            Return occ
        End Function
    End Class

    ''' <summary>A placed document: its position (translation) and orientation.</summary>
    Public Class Occurrence
        Friend Position As New V3(0, 0, 0)
        ''' <summary>The images of the document's X, Y and Z axes.</summary>
        Friend Axes As V3() = {New V3(1, 0, 0), New V3(0, 1, 0), New V3(0, 0, 1)}

        Friend Sub New(ByVal strName As String, ByVal strFile As String, ByVal objDocument As Object)
            Name = strName
            OccurrenceFileName = strFile
            OccurrenceDocument = objDocument
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property OccurrenceFileName As String

        ''' <summary>The document placed (Nothing when its file was not made in this session).</summary>
        Public ReadOnly Property OccurrenceDocument As Object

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

    ''' <summary>What the 3-D relations share: the kind named in the listing.</summary>
    Public MustInherit Class Relation3dBase
        Friend ReadOnly KindName As String

        Friend Sub New(ByVal strKind As String)
            KindName = strKind
        End Sub
    End Class

    ''' <summary>Fixes an occurrence where it is.</summary>
    Public Class GroundRelation3d
        Inherits Relation3dBase
        Private ReadOnly m_Owner As Relations3d
        Friend ReadOnly Occurrence As Occurrence

        Friend Sub New(ByVal objOwner As Relations3d, ByVal occ As Occurrence)
            MyBase.New("Ground")
            m_Owner = objOwner
            Occurrence = occ
        End Sub

        Public Sub Delete()
            m_Owner.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>Two cylinders or axes turning together at the ratio RatioValue1 : RatioValue2, listed as "Gear turns=1:2".</summary>
    Public Class GearRelation3d
        Inherits Relation3dBase
        Friend ReadOnly Reference1 As Object, Reference2 As Object
        Friend ReadOnly RatioValue1 As Double, RatioValue2 As Double

        Friend Sub New(ByVal r1 As Object, ByVal r2 As Object, ByVal v1 As Double, ByVal v2 As Double)
            MyBase.New("Gear turns=" & Listing.Num(v1) & ":" & Listing.Num(v2))
            Reference1 = r1 : Reference2 = r2
            RatioValue1 = v1 : RatioValue2 = v2
        End Sub
    End Class

    ''' <summary>Two planes made coplanar.</summary>
    Public Class PlanarRelation3d
        Inherits Relation3dBase
        Friend ReadOnly Reference1 As Object, Reference2 As Object

        Friend Sub New(ByVal r1 As Object, ByVal r2 As Object)
            MyBase.New("Planar")
            Reference1 = r1 : Reference2 = r2
        End Sub
    End Class

    Public Class Relations3d
        Inherits ItemList(Of Relation3dBase)

        ''' <summary>A gear relation between two references to cylindrical faces or axes.</summary>
        Public Function AddGear(ByVal Object1 As Object, ByVal Object2 As Object, ByVal GearType As Relation3dGearTypeConstants, ByVal RatioType As Relation3dGearRatioTypeConstants,
                                ByVal RatioValue1 As Double, ByVal RatioValue2 As Double, ByVal Reverse As Boolean) As GearRelation3d
            Return Keep(New GearRelation3d(Object1, Object2, RatioValue1, RatioValue2))
        End Function

        ''' <summary>A planar relation between two references to planes or planar faces.</summary>
        Public Function AddPlanar(ByVal Object1 As Object, ByVal Object2 As Object, ByVal NormalsAligned As Boolean, ByVal ConstrainingPoint1 As Object, ByVal ConstrainingPoint2 As Object) As PlanarRelation3d
            Return Keep(New PlanarRelation3d(Object1, Object2))
        End Function
    End Class

End Namespace
