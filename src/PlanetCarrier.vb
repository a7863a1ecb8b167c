Imports System.ComponentModel

''' <summary>
''' The plate of a planetary set that carries the planet pins: a round plate with a centre bore
''' and one pin hole for each planet on the planet circle. The part is an extruded plate with one
''' pin hole cut and patterned about the axis.
''' </summary>
Public Class PlanetCarrier
    Inherits GearComponent

#Region " Properties - Browsable"

    <Category("b Carrier"), Description("Carrier OD is the outside diameter of the plate.")> _
    Public Property Carrier_OD() As String
        Get
            Return Format(dblCarrierOD, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblCarrierOD, False)
        End Set
    End Property

    <Category("b Carrier"), Description("Carrier Thickness is the thickness of the plate.")> _
    Public Property Carrier_Thickness() As String
        Get
            Return Format(dblCarrierThickness, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblCarrierThickness, False)
        End Set
    End Property

    <Category("b Carrier"), Description("Center Bore is the diameter of the hole in the middle of the plate; 0 leaves the plate solid.")> _
    Public Property Center_Bore() As String
        Get
            Return Format(dblCenterBore, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblCenterBore, True)
        End Set
    End Property

    <Category("c Planets"), Description("Number of Planets is how many planet pins the carrier holds, from 1 to 12.")> _
    Public Property Number_of_Planets() As String
        Get
            Return intNumberOfPlanets.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberOfPlanets, 1, 12)
        End Set
    End Property

    <Category("c Planets"), Description("Planet Circle Diameter is the circle of the planet pin centres: the sun's and a planet's pitch diameters added.")> _
    Public Property Planet_Circle_Diameter() As String
        Get
            Return Format(dblPlanetCircleDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblPlanetCircleDiameter, False)
        End Set
    End Property

    <Category("c Planets"), Description("Planet Pin Diameter is the diameter of each planet pin hole.")> _
    Public Property Planet_Pin_Diameter() As String
        Get
            Return Format(dblPinDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblPinDiameter, False)
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property dblCarrierOD() As Double = 4
    <Browsable(False)> Public Property dblCarrierThickness() As Double = 0.5
    ''' <summary>
    ''' The centre bore, at first the options' default bore in the carrier's units.
    ''' </summary>
    <Browsable(False)> Public Property dblCenterBore() As Double = DefaultBore()
    <Browsable(False)> Public Property intNumberOfPlanets() As Integer = 3
    <Browsable(False)> Public Property dblPlanetCircleDiameter() As Double = 2.5
    <Browsable(False)> Public Property dblPinDiameter() As Double = 0.375

    <Browsable(False)> Public ReadOnly Property dblFaceWidth() As Double
        Get
            Return dblCarrierThickness
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the planet circle, pin and centre bore diameters by f when the units switch;
    ''' SwitchPartScale rescales the outside diameter and the thickness.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        dblPlanetCircleDiameter *= f
        dblPinDiameter *= f
        dblCenterBore *= f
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
            .SketchCI.Entities = New Collection From {Circle(0, dblCarrierOD)}
            If dblCenterBore > 0 Then .SketchCI.Entities.Add(Circle(0, dblCenterBore))
            .Depth1 = T / 2
            .Depth2 = T / 2
            .intSideSE = 1
            .Name = "Plate"
        End With
        ' CreatePartInCad names the base extrude's sketch after the revolve base's sketch, which
        ' otherwise stays empty.
        objPart.SketchRevolveBase.SketchCI.SketchName = "Plate"

        Dim objHole As New SketchCI
        objHole.SketchName = "PinHole"
        objHole.Plane = PartFeaturesALL.PlanesCI.Top
        objHole.Entities = New Collection From {Circle(dblPlanetCircleDiameter / 2, dblPinDiameter)}
        objPart.SketchExtrudeTooth = ToothCut(objHole, T, myAP)
        objPart.SketchExtrudeTooth.Name = "PinHole"
        CircularPattern(objPart.Pattern, "PinHolePattern", intNumberOfPlanets, dblPlanetCircleDiameter / 2)

        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(dblPlanetCircleDiameter)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

    ''' <summary>
    ''' A sketch circle of diameter dblDiameter centred dblY up the sketch Y axis.
    ''' </summary>
    Private Shared Function Circle(ByVal dblY As Double, ByVal dblDiameter As Double) As CircleCI
        Dim objCircle As New CircleCI
        objCircle.Yc = dblY
        objCircle.Diameter = dblDiameter
        Return objCircle
    End Function

End Class
