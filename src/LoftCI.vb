Imports System.Collections.Generic

''' <summary>
''' A tooth cut lofted through intSketches sections. Item(i) is section i's offset from
''' Offsetplane, blnPlaneDirection(i) its side.
''' </summary>
Public Class LoftCI

    Private m_colSketches As New List(Of SketchCI)
    Private m_colOffsets As New List(Of Double)
    Private m_colDirections As New List(Of Boolean)

    Public Name As String = ""
    Public IsCut As Boolean = True
    Public Offsetplane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public dblWormAxisDist As Double

    ''' <summary>
    ''' Adds a section at dblOffset from Offsetplane, on the normal side when blnDirection.
    ''' </summary>
    Public Sub AddSection(ByVal objSketch As SketchCI, ByVal dblOffset As Double, ByVal blnDirection As Boolean)
        m_colSketches.Add(objSketch)
        m_colOffsets.Add(dblOffset)
        m_colDirections.Add(blnDirection)
    End Sub

    Public ReadOnly Property intSketches() As Integer
        Get
            Return m_colSketches.Count
        End Get
    End Property

    ''' <summary>
    ''' Section Index, or Nothing past the last one, so Sketch(0) of an empty loft is Nothing.
    ''' </summary>
    Public ReadOnly Property Sketch(ByVal Index As Integer) As SketchCI
        Get
            If Index < m_colSketches.Count Then Return m_colSketches(Index)
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Double
        Get
            Return m_colOffsets(Index)
        End Get
    End Property

    Public ReadOnly Property blnPlaneDirection(ByVal Index As Integer) As Boolean
        Get
            Return m_colDirections(Index)
        End Get
    End Property

End Class
