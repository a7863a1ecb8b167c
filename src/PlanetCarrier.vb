Imports System.ComponentModel

''' <summary>
''' The plate of a planetary set that carries the planet pins: a round plate with a centre bore
''' and one pin hole for each planet on the planet circle. The part is an extruded plate with one
''' pin hole cut and patterned about the axis.
''' </summary>
Public Class PlanetCarrier

    Private m_Units As ciUnits = ciUnits.Inches

    Public Sub New()
        dblCenterBore = Default1.objOptions.dblDefaultBoreSize
        If Default1.objOptions.inch <> inch Then dblCenterBore *= If(inch = 1, 1 / 25.4, 25.4)
    End Sub

#Region " Properties - Browsable"

    <Category("a General"), Description("Component Name is the name of this carrier, used for its part.")> _
    Public Property Component_Name() As String
        Get
            Return strName
        End Get
        Set(ByVal Value As String)
            strName = Value
        End Set
    End Property

    <Category("a General"), Description("Units are the length units of this carrier. Switching them keeps its size.")> _
    Public Property Units() As ciUnits
        Get
            Return m_Units
        End Get
        Set(ByVal Value As ciUnits)
            If Value <> m_Units Then
                ' SwitchPartScale rescales the outside diameter and the thickness; the other
                ' lengths are rescaled here.
                Dim dblFactor As Double = If(Value = ciUnits.Inches, 1 / 25.4, 25.4)
                dblPlanetCircleDiameter *= dblFactor
                dblPinDiameter *= dblFactor
                dblCenterBore *= dblFactor
                m_Units = Value
                Default1.SwitchPartScale(Me)
            End If
        End Set
    End Property

    <Category("b Carrier"), Description("Carrier OD is the outside diameter of the plate.")> _
    Public Property Carrier_OD() As String
        Get
            Return Format(dblCarrierOD, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblCarrierOD)
        End Set
    End Property

    <Category("b Carrier"), Description("Carrier Thickness is the thickness of the plate.")> _
    Public Property Carrier_Thickness() As String
        Get
            Return Format(dblCarrierThickness, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblCarrierThickness)
        End Set
    End Property

    <Category("b Carrier"), Description("Center Bore is the diameter of the hole in the middle of the plate; 0 leaves the plate solid.")> _
    Public Property Center_Bore() As String
        Get
            Return Format(dblCenterBore, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractLinearValue(Value, dbl, 4, LengthUnits, blnValue)
            If blnValue And dbl >= 0 Then dblCenterBore = dbl
        End Set
    End Property

    <Category("c Planets"), Description("Number of Planets is how many planet pins the carrier holds, from 1 to 12.")> _
    Public Property Number_of_Planets() As String
        Get
            Return intNumberOfPlanets.ToString
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 4, blnValue)
            If blnValue And dbl = Int(dbl) And dbl >= 1 And dbl <= 12 Then intNumberOfPlanets = CInt(dbl)
        End Set
    End Property

    <Category("c Planets"), Description("Planet Circle Diameter is the circle of the planet pin centres: the sun's and a planet's pitch diameters added.")> _
    Public Property Planet_Circle_Diameter() As String
        Get
            Return Format(dblPlanetCircleDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblPlanetCircleDiameter)
        End Set
    End Property

    <Category("c Planets"), Description("Planet Pin Diameter is the diameter of each planet pin hole.")> _
    Public Property Planet_Pin_Diameter() As String
        Get
            Return Format(dblPinDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblPinDiameter)
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property strName() As String = "PlanetCarrier"
    <Browsable(False)> Public Property strInternalID() As String = Guid.NewGuid.ToString
    <Browsable(False)> Public Property dblCarrierOD() As Double = 4
    <Browsable(False)> Public Property dblCarrierThickness() As Double = 0.5
    <Browsable(False)> Public Property dblCenterBore() As Double
    <Browsable(False)> Public Property intNumberOfPlanets() As Integer = 3
    <Browsable(False)> Public Property dblPlanetCircleDiameter() As Double = 2.5
    <Browsable(False)> Public Property dblPinDiameter() As Double = 0.375

    <Browsable(False)> Public ReadOnly Property dblFaceWidth() As Double
        Get
            Return dblCarrierThickness
        End Get
    End Property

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

#End Region

    ''' <summary>
    ''' Parses a length in this carrier's units into dblValue; unparsed or non-positive input is
    ''' dropped.
    ''' </summary>
    Private Sub SetLength(ByVal Value As String, ByRef dblValue As Double)
        Dim dbl As Double
        Dim blnValue As Boolean
        Default1.ExtractLinearValue(Value, dbl, 4, LengthUnits, blnValue)
        If blnValue And dbl > 0 Then dblValue = dbl
    End Sub

    ''' <summary>
    ''' The carrier's part: the plate (outside circle and centre bore) extruded half the
    ''' thickness each side of the Top plane, one pin hole on the planet circle at +Y cut through
    ''' it and patterned once a planet, and the planet circle as a reference sketch.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim T As Double = dblCarrierThickness
        objPart.PartName = strName
        With objPart.SketchExtrudeBase
            .SketchCI.SketchName = "Plate"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            .SketchCI.Entities = New Collection From {Circle(0, dblCarrierOD, False)}
            If dblCenterBore > 0 Then .SketchCI.Entities.Add(Circle(0, dblCenterBore, False))
            .Depth1 = T / 2
            .Depth2 = T / 2
            .intSideSE = 1
            .Name = "Plate"
        End With
        ' CreatePartInCad names the base extrude's sketch after the revolve base's sketch, which
        ' otherwise stays empty.
        objPart.SketchRevolveBase.SketchCI.SketchName = "Plate"
        objPart.Pattern.Plane = PartFeaturesALL.PlanesCI.Top

        objPart.SketchExtrudeTooth = New ExtrudeCI
        With objPart.SketchExtrudeTooth
            .SketchCI.SketchName = "PinHole"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            .SketchCI.Entities = New Collection From {Circle(dblPlanetCircleDiameter / 2, dblPinDiameter, False)}
            .IsCut = True
            .Depth1 = T / 2
            .Depth2 = T / 2
            .intSideSE = 1
            .Name = "PinHole"
            .Offset = GearGeometry.JoinedOffset(myAP, T)
        End With
        With objPart.Pattern
            .PatternType = EntitiesCI.PatternType.Circular
            .TeethToPattern = CShort(intNumberOfPlanets)
            .RepeatIncrement = 2 * Math.PI / intNumberOfPlanets
            .dblPatternRadius = dblPlanetCircleDiameter / 2
            .Name = "PinHolePattern"
        End With

        objPart.AuxiliarySketch.SketchCI.Entities = New Collection From {Circle(0, dblPlanetCircleDiameter, True)}
        objPart.AuxiliarySketch.SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
        objPart.AuxiliarySketch.SketchCI.SketchName = "PitchCircle"
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

    ''' <summary>
    ''' A sketch circle of diameter dblDiameter centred dblY up the sketch Y axis.
    ''' </summary>
    Private Shared Function Circle(ByVal dblY As Double, ByVal dblDiameter As Double, ByVal blnConstruction As Boolean) As CircleCI
        Dim objCircle As New CircleCI
        objCircle.Yc = dblY
        objCircle.Diameter = dblDiameter
        objCircle.Construction = blnConstruction
        Return objCircle
    End Function

End Class
