''' <summary>
''' What every sketch element carries besides its geometry: the construction flag and three
''' slots (0 to 2) of restraint and dimension that DrawSketch applies one by one.
''' </summary>
Public Class EntityCI

    Private m_Restraint(2) As EntitiesCI.Restraints
    Private m_DimensionType(2) As EntitiesCI.DimensionOrient
    Private m_DimensionPartner(2) As Integer
    Private m_Dimx(2) As Double
    Private m_Dimy(2) As Double
    Private m_DimensionName(2) As String

    Public Construction As Boolean

    Public Property Restraint(ByVal Index As Integer) As EntitiesCI.Restraints
        Get
            Return m_Restraint(Index)
        End Get
        Set(ByVal Value As EntitiesCI.Restraints)
            m_Restraint(Index) = Value
        End Set
    End Property

    Public Property DimensionType(ByVal Index As Integer) As EntitiesCI.DimensionOrient
        Get
            Return m_DimensionType(Index)
        End Get
        Set(ByVal Value As EntitiesCI.DimensionOrient)
            m_DimensionType(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' 0 is the sketch origin, -1 the revolve axis and n the element placed n steps earlier.
    ''' </summary>
    Public Property DimensionPartner(ByVal Index As Integer) As Integer
        Get
            Return m_DimensionPartner(Index)
        End Get
        Set(ByVal Value As Integer)
            m_DimensionPartner(Index) = Value
        End Set
    End Property

    Public Property Dimx(ByVal Index As Integer) As Double
        Get
            Return m_Dimx(Index)
        End Get
        Set(ByVal Value As Double)
            m_Dimx(Index) = Value
        End Set
    End Property

    Public Property Dimy(ByVal Index As Integer) As Double
        Get
            Return m_Dimy(Index)
        End Get
        Set(ByVal Value As Double)
            m_Dimy(Index) = Value
        End Set
    End Property

    Public Property DimensionName(ByVal Index As Integer) As String
        Get
            Return m_DimensionName(Index)
        End Get
        Set(ByVal Value As String)
            m_DimensionName(Index) = Value
        End Set
    End Property

End Class
