' Stand-in for the Solid Edge COM API (namespace SolidEdgeGeometry): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections
Imports System.Collections.Generic
Imports SolidEdgeFramework

Namespace SolidEdgeGeometry

    Public Enum FeatureTopologyQueryTypeConstants
        igQueryAll = 1
        igQueryCylinder = 2
    End Enum

    ''' <summary>A straight edge in model space, from its start point to its end point.</summary>
    Public Class Edge
        Friend ReadOnly StartPoint As V3
        Friend ReadOnly EndPoint As V3

        Friend Sub New(ByVal ptStart As V3, ByVal ptEnd As V3)
            StartPoint = ptStart
            EndPoint = ptEnd
        End Sub

        ''' <summary>The start, middle or end point of the edge.</summary>
        Friend Function PointAt(ByVal eType As SolidEdgeConstants.KeyPointType) As V3
            Select Case eType
                Case SolidEdgeConstants.KeyPointType.igKeyPointStart
                    Return StartPoint
                Case SolidEdgeConstants.KeyPointType.igKeyPointEnd
                    Return EndPoint
                Case SolidEdgeConstants.KeyPointType.igKeyPointMiddle
                    Return (StartPoint + EndPoint) * 0.5
                Case Else
                    Throw New ArgumentException("Unknown key point type.", "eType")
            End Select
        End Function
    End Class

    Public Class Edges
        Implements IEnumerable

        Private ReadOnly m_Items As List(Of Edge)

        Friend Sub New(ByVal items As List(Of Edge))
            m_Items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>The edge at a 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Edge
            Get
                If Index < 1 OrElse Index > m_Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return m_Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>Declared by the program only.</summary>
    Public Class Vertex
        Private Sub New()
        End Sub
    End Class

    ''' <summary>A face of a body; Geometry says whether it is a plane, a cylinder or a cone.</summary>
    Public Class Face
        Private ReadOnly m_Geometry As Object

        Friend Sub New(ByVal eType As SolidEdgeConstants.GNTTypePropertyConstants)
            Select Case eType
                Case SolidEdgeConstants.GNTTypePropertyConstants.igCylinder
                    m_Geometry = New Cylinder
                Case SolidEdgeConstants.GNTTypePropertyConstants.igCone
                    m_Geometry = New Cone
                Case Else
                    m_Geometry = New Plane
            End Select
        End Sub

        Public ReadOnly Property Geometry As Object
            Get
                Return m_Geometry
            End Get
        End Property

        Friend ReadOnly Property IsCylinder As Boolean
            Get
                Return TypeOf m_Geometry Is Cylinder
            End Get
        End Property
    End Class

    Public Class Faces
        Implements IEnumerable

        Private ReadOnly m_Items As List(Of Face)

        Friend Sub New(ByVal items As List(Of Face))
            m_Items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>The face at a 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Face
            Get
                If Index < 1 OrElse Index > m_Items.Count Then Throw New ArgumentOutOfRangeException("Index", "The body has no face " & Index & " of that kind.")
                Return m_Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    Public Class Plane
        Public ReadOnly Property Type As SolidEdgeConstants.GNTTypePropertyConstants
            Get
                Return SolidEdgeConstants.GNTTypePropertyConstants.igPlane
            End Get
        End Property
    End Class

    Public Class Cylinder
        Public ReadOnly Property Type As SolidEdgeConstants.GNTTypePropertyConstants
            Get
                Return SolidEdgeConstants.GNTTypePropertyConstants.igCylinder
            End Get
        End Property
    End Class

    Public Class Cone
        Public ReadOnly Property Type As SolidEdgeConstants.GNTTypePropertyConstants
            Get
                Return SolidEdgeConstants.GNTTypePropertyConstants.igCone
            End Get
        End Property
    End Class

    ''' <summary>The solid of a model: its faces come from the model's features, in feature order.</summary>
    Public Class Body
        Private ReadOnly m_Model As SolidEdgePart.Model

        Friend Sub New(ByVal objModel As SolidEdgePart.Model)
            m_Model = objModel
        End Sub

        ''' <summary>All faces, or only the cylindrical ones (igQueryCylinder).</summary>
        Public Function Faces(ByVal QueryType As SolidEdgeConstants.FeatureTopologyQueryTypeConstants) As Faces
            Dim result As New List(Of Face)
            For Each f As SolidEdgePart.FeatureBase In m_Model.Document.Features
                For Each fc As Face In f.SideFaceList()
                    If QueryType <> SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryCylinder OrElse fc.IsCylinder Then result.Add(fc)
                Next
            Next
            Return New Faces(result)
        End Function
    End Class

End Namespace
