' Stand-in for the Solid Edge COM API (namespace SolidEdgeGeometry): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections.Generic
Imports System.Linq
Imports SolidEdgeConstants
Imports SolidEdgeFramework

Namespace SolidEdgeGeometry

    Public Enum FeatureTopologyQueryTypeConstants
        igQueryAll = 1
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
        Friend Function PointAt(ByVal eType As KeyPointType) As V3
            If eType = KeyPointType.igKeyPointStart Then Return StartPoint
            If eType = KeyPointType.igKeyPointEnd Then Return EndPoint
            Return (StartPoint + EndPoint) * 0.5
        End Function
    End Class

    Public Class Edges
        Inherits ItemList(Of Edge)

        Friend Sub New(ByVal colEdges As IEnumerable(Of Edge))
            Items.AddRange(colEdges)
        End Sub
    End Class

    ''' <summary>Declared by the program only.</summary>
    Public Class Vertex
        Private Sub New()
        End Sub
    End Class

    ''' <summary>The surface of a face; Type says whether it is a plane, a cylinder or a cone.</summary>
    Public Class FaceGeometry
        Friend Sub New(ByVal eType As GNTTypePropertyConstants)
            Type = eType
        End Sub

        Public ReadOnly Property Type As GNTTypePropertyConstants
    End Class

    ''' <summary>A face of a body.</summary>
    Public Class Face
        Friend Sub New(ByVal eType As GNTTypePropertyConstants)
            Geometry = New FaceGeometry(eType)
        End Sub

        Public ReadOnly Property Geometry As FaceGeometry
    End Class

    Public Class Faces
        Inherits ItemList(Of Face)

        Friend Sub New(ByVal colFaces As IEnumerable(Of Face))
            Items.AddRange(colFaces)
        End Sub
    End Class

    ''' <summary>The solid of a model: its faces come from the model's features, in feature order.</summary>
    Public Class Body
        Private ReadOnly m_Model As SolidEdgePart.Model

        Friend Sub New(ByVal objModel As SolidEdgePart.Model)
            m_Model = objModel
        End Sub

        ''' <summary>The cylindrical faces (igQueryCylinder).</summary>
        Public Function Faces(ByVal QueryType As SolidEdgeConstants.FeatureTopologyQueryTypeConstants) As Faces
            Return New Faces(m_Model.Document.Features.SelectMany(Function(f) f.SideFaceList()).Where(Function(fc) fc.Geometry.Type = GNTTypePropertyConstants.igCylinder))
        End Function
    End Class

End Namespace
