Imports System.Collections.Generic

''' <summary>
''' A spiral bevel tooth cut through intSketches sections, each on the plane through the three
''' points of its SketchCI.dblPlanePoints. Item(i) gives those points.
''' </summary>
Public Class SweepCI

    Private m_colSketches As New List(Of SketchCI)

    Public Name As String = ""

    Public Sub AddSection(ByVal objSketch As SketchCI)
        m_colSketches.Add(objSketch)
    End Sub

    Public ReadOnly Property intSketches() As Integer
        Get
            Return m_colSketches.Count
        End Get
    End Property

    Public ReadOnly Property SketchesCI(ByVal Index As Integer) As SketchCI
        Get
            Return m_colSketches(Index)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Double(,)
        Get
            Return m_colSketches(Index).dblPlanePoints
        End Get
    End Property

End Class
