Imports System.ComponentModel

''' <summary>
''' What every component class shares: its name and internal ID, its length units (one setting
''' seen three ways: Units, inch and LengthUnits), the options' decimals, the parsing of the
''' values typed in the grid, a new hub with the options' default bore, and the part pieces that
''' the components build alike (the revolved blank, the tooth cut, the circular pattern and the
''' pitch circle).
''' </summary>
Public MustInherit Class GearComponent

    Private m_Units As ciUnits = ciUnits.Inches

    ''' <summary>
    ''' Names the component after its type (e.g. "Spur") and gives it a new internal ID.
    ''' </summary>
    Protected Sub New()
        strName = TypeName(Me)
        strInternalID = Guid.NewGuid.ToString
    End Sub

#Region " Properties - Browsable"

    <Category("a General"), Description("Component Name is the name of this component, used for its part.")> _
    Public Overridable Property Component_Name() As String
        Get
            Return strName
        End Get
        Set(ByVal Value As String)
            strName = Value
        End Set
    End Property

    ''' <summary>
    ''' On a change: ScaleLengths and the hub rescale the stored lengths by 25.4 or 1/25.4 so the
    ''' size stays, the units are set, the hub takes them, and SwitchPartScale sees the component.
    ''' </summary>
    <Category("a General"), Description("Units are the length units of this component. Switching them keeps its size.")> _
    Public Property Units() As ciUnits
        Get
            Return m_Units
        End Get
        Set(ByVal Value As ciUnits)
            If Value <> m_Units Then
                Dim f As Double = If(Value = ciUnits.Inches, 1 / Default1.m254, Default1.m254)
                ScaleLengths(f)
                If objHub IsNot Nothing Then objHub.Scale(f)
                m_Units = Value
                If objHub IsNot Nothing Then objHub.LengthUnits = LengthUnits
                Default1.SwitchPartScale(Me)
            End If
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property strName() As String
    <Browsable(False)> Public Property strInternalID() As String

    <Browsable(False)> Public ReadOnly Property inch() As Integer
        Get
            Return CInt(m_Units)
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property LengthUnits() As String
        Get
            Return If(m_Units = ciUnits.Inches, "in", "mm")
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property strDecimals() As String
        Get
            Return Default1.objOptions.strDecimals
        End Get
    End Property

    ''' <summary>
    ''' One inch in this component's length units: 1 or 25.4.
    ''' </summary>
    Protected ReadOnly Property dblInch() As Double
        Get
            Return If(m_Units = ciUnits.Inches, 1, Default1.m254)
        End Get
    End Property

    ''' <summary>
    ''' The hub that a units switch rescales with the component; Nothing for a component without
    ''' a hub.
    ''' </summary>
    Protected Overridable ReadOnly Property objHub() As HubBore
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region "Units and input"

    ''' <summary>
    ''' Multiplies the component's own stored lengths by f when its units switch.
    ''' </summary>
    Protected Overridable Sub ScaleLengths(ByVal f As Double)
    End Sub

    ''' <summary>
    ''' The options' default bore size in this component's units.
    ''' </summary>
    Protected Function DefaultBore() As Double
        Dim dblBore As Double = Default1.objOptions.dblDefaultBoreSize
        If Default1.objOptions.inch <> inch Then dblBore *= If(inch = 1, 1 / Default1.m254, Default1.m254)
        Return dblBore
    End Function

    ''' <summary>
    ''' A new hub in this component's units whose bore is the options' default bore.
    ''' </summary>
    Protected Function NewHub() As HubBore
        Dim objNewHub As New HubBore
        objNewHub.LengthUnits = LengthUnits
        objNewHub.dblBore = DefaultBore()
        Return objNewHub
    End Function

    ''' <summary>
    ''' Parses a length typed in the grid (units and arithmetic allowed) into dbl; True when it
    ''' parsed.
    ''' </summary>
    Protected Function ParseLength(ByVal Value As String, ByRef dbl As Double) As Boolean
        Dim blnValue As Boolean
        Default1.ExtractLinearValue(Value, dbl, 4, LengthUnits, blnValue)
        Return blnValue
    End Function

    ''' <summary>
    ''' Parses an angle in degrees typed in the grid into dbl; True when it parsed.
    ''' </summary>
    Protected Shared Function ParseAngle(ByVal Value As String, ByRef dbl As Double) As Boolean
        Dim blnValue As Boolean
        Default1.ExtractDegreeValue(Value, dbl, 4, blnValue)
        Return blnValue
    End Function

    ''' <summary>
    ''' Parses a plain number typed in the grid into dbl, rounded to intDecimals; True when it
    ''' parsed.
    ''' </summary>
    Protected Shared Function ParseNumber(ByVal Value As String, ByRef dbl As Double, Optional ByVal intDecimals As Integer = 4) As Boolean
        Dim blnValue As Boolean
        Default1.ExtractSimpleValue(Value, dbl, intDecimals, blnValue)
        Return blnValue
    End Function

    ''' <summary>
    ''' Parses a length into dblValue: above 0, or 0 and above when blnZero; other or unparsed
    ''' input is dropped.
    ''' </summary>
    Protected Sub SetLength(ByVal Value As String, ByRef dblValue As Double, ByVal blnZero As Boolean)
        Dim dbl As Double
        If ParseLength(Value, dbl) And (dbl > 0 Or (blnZero And dbl = 0)) Then dblValue = dbl
    End Sub

    ''' <summary>
    ''' Parses a whole count from dblMin to dblMax into intCount; other or unparsed input is
    ''' dropped.
    ''' </summary>
    Protected Shared Sub SetCount(ByVal Value As String, ByRef intCount As Integer, ByVal dblMin As Double, Optional ByVal dblMax As Double = Double.PositiveInfinity)
        Dim dbl As Double
        If ParseNumber(Value, dbl) And dbl = Int(dbl) And dbl >= dblMin And dbl <= dblMax Then intCount = CInt(dbl)
    End Sub

#End Region

#Region "Part pieces"

    ''' <summary>
    ''' Sets the part's base revolve to objSketch about the sketch Y axis (dblAxis each way), a
    ''' full turn named "Blank", dblDepth deep.
    ''' </summary>
    Protected Shared Sub RevolveBlank(ByVal objPart As PartFeaturesALL, ByVal objSketch As SketchCI, ByVal dblAxis As Double, ByVal dblDepth As Double)
        With objPart.SketchRevolveBase
            .SketchCI = objSketch
            .Axis = GearGeometry.RevolveAxis(dblAxis)
            .Degrees = 360
            .Name = "Blank"
            .Depth = dblDepth
        End With
    End Sub

    ''' <summary>
    ''' The tooth cut "Tooth": objSketch extruded half of dblWidth each side of its plane, offset
    ''' for a joined part.
    ''' </summary>
    Protected Shared Function ToothCut(ByVal objSketch As SketchCI, ByVal dblWidth As Double, ByVal myAP As AssyPosition) As ExtrudeCI
        Dim objTooth As New ExtrudeCI
        objTooth.SketchCI = objSketch
        objTooth.IsCut = True
        objTooth.Depth1 = dblWidth / 2 : objTooth.Depth2 = dblWidth / 2
        objTooth.intSideSE = 1
        objTooth.Name = "Tooth"
        objTooth.Offset = GearGeometry.JoinedOffset(myAP, dblWidth)
        Return objTooth
    End Function

    ''' <summary>
    ''' Makes objPattern a circular pattern strName about the axis on the Top plane: intCount
    ''' copies one turn / intCount apart, at dblRadius.
    ''' </summary>
    Protected Shared Sub CircularPattern(ByVal objPattern As PatternCI, ByVal strName As String, ByVal intCount As Integer, ByVal dblRadius As Double)
        With objPattern
            .Name = strName
            .Plane = PartFeaturesALL.PlanesCI.Top
            .PatternType = EntitiesCI.PatternType.Circular
            .TeethToPattern = CShort(intCount)
            .RepeatIncrement = Default1.PI2 / intCount
            .dblPatternRadius = dblRadius
        End With
    End Sub

    ''' <summary>
    ''' The pitch circle as a construction circle on the Top plane, sketch "PitchCircle".
    ''' </summary>
    Protected Shared Function PitchCircleSketch(ByVal dblPitchDiameter As Double) As SketchCI
        Dim objSketch As New SketchCI
        Dim objCircle As New CircleCI
        objCircle.Diameter = dblPitchDiameter
        objCircle.Construction = True
        objSketch.SketchName = "PitchCircle"
        objSketch.Plane = PartFeaturesALL.PlanesCI.Top
        objSketch.Entities = New Collection From {objCircle}
        Return objSketch
    End Function

#End Region

End Class
