Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Math

''' <summary>
''' A worm and its worm wheel. One axial pitch (stored as the axial module in the set's length
''' units) serves both: the wheel's pitch diameter is teeth times that module and the worm's lead
''' is threads times the axial pitch. The set describes three parts: the wheel (PartCADGear), the
''' worm (PartCADworm) and the hob cutter of the advanced cavity method (PartCADhobb).
''' </summary>
Public Class WormGearSet
    Inherits GearComponent

    ''' <summary>
    ''' The hand of the worm's thread; the wheel's teeth have the same hand.
    ''' </summary>
    Public Enum Direction
        Right_Hand
        Left_Hand
    End Enum

    ''' <summary>
    ''' The worm's form: a cylinder with a helical thread, or an hourglass that wraps the wheel.
    ''' </summary>
    Public Enum WormType
        Cylindrical
        Double_Enveloping
    End Enum

    ''' <summary>
    ''' The wheel's hub, whose bore starts as the options' default bore in the set's units.
    ''' </summary>
    Private m_Hub_and_Bore As HubBore = NewHub()

#Region " Properties - Browsable"

    ''' <summary>
    ''' The name of the set and of its parts; an empty name is dropped.
    ''' </summary>
    <Description("Component Name is the name of the set and of its parts.")> _
    Public Overrides Property Component_Name() As String
        Get
            Return strName
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then strName = Value
        End Set
    End Property

    <Category("a General"), Description("Worm Type is the worm's form: Cylindrical (a helical thread) or Double Enveloping (an hourglass worm that wraps the wheel).")> _
    Public Property Worm_Type() As WormType = WormType.Cylindrical

    <Category("a General"), Description("Wheel Cut Method is how the wheel's teeth are cut: Loft (sections through the worm axis), Helix (a tooth space swept along the wheel's helix) or Cavity (no teeth in the part; the hob cutter of Create Advanced Worm Gear cuts them).")> _
    Public Property Wheel_Cut_Method() As PartFeaturesALL.WormWheelCutType = PartFeaturesALL.WormWheelCutType.Loft

    <Category("a General"), Description("Direction Gear is the hand of the worm thread and of the wheel's teeth.")> _
    Public Property Direction_Gear() As Direction = Direction.Right_Hand

    <Category("b Pitch"), Description("Number of Teeth is the number of teeth of the wheel (10 to 1000).")> _
    Public Property Number_of_Teeth() As String
        Get
            Return intNumberOfTeeth.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberOfTeeth, 10, 1000)
        End Set
    End Property

    <Category("b Pitch"), Description("Threads is the number of starts of the worm (1 to 12).")> _
    Public Property Threads() As String
        Get
            Return intThreads.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intThreads, 1, 12)
        End Set
    End Property

    <Category("b Pitch"), Description("Diametral Pitch is the axial diametral pitch (teeth per inch of wheel pitch diameter). It and Module are one value.")> _
    Public Property Diametral_Pitch() As String
        Get
            Return Format(dblInch / dblAxialModule, "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblAxialModule = dblInch / dbl
        End Set
    End Property

    <Category("b Pitch"), Description("Module is the axial module in millimetres (wheel pitch diameter per tooth). It and Diametral Pitch are one value.")> _
    Public Property Modular() As String
        Get
            Return Format(dblAxialModule * If(inch = 1, Default1.m254, 1), "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblAxialModule = dbl / If(inch = 1, Default1.m254, 1)
        End Set
    End Property

    <Category("b Pitch"), Description("Pressure Angle is the axial pressure angle of the worm thread, the wheel's pressure angle in its mid plane (above 0, below 45 degrees).")> _
    Public Property Pressure_Angle() As String
        Get
            Return Format(dblPressureAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseAngle(Value, dbl) And dbl > 0 And dbl < 45 Then dblPressureAngle = dbl
        End Set
    End Property

    <Category("c Size"), Description("Diameter Pitch Worm is the pitch diameter of the worm.")> _
    Public Property Diameter_Pitch_Worm() As String
        Get
            Return Format(dblWormPitchDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblWormPitchDiameter, False)
        End Set
    End Property

    <Category("c Size"), Description("Face Width is the width of the wheel.")> _
    Public Property Face_Width() As String
        Get
            Return Format(dblFaceWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblFaceWidth, False)
        End Set
    End Property

    <Category("c Size"), Description("Length Worm is the length of the worm's threaded part.")> _
    Public Property Length_Worm() As String
        Get
            Return Format(dblWormLength, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblWormLength, False)
        End Set
    End Property

    <Category("d Tooth"), Description("Addendum Modification Coefficient Wheel is the wheel's profile shift in modules (-1 to 1).")> _
    Public Property Addendum_Modification_Coefficient_Wheel() As String
        Get
            Return Format(dblAddendumModWheel, "0.0000")
        End Get
        Set(ByVal Value As String)
            SetCoefficient(Value, dblAddendumModWheel)
        End Set
    End Property

    <Category("d Tooth"), Description("Addendum Modification Coefficient Worm is the worm's profile shift in modules (-1 to 1).")> _
    Public Property Addendum_Modification_Coefficient_Worm() As String
        Get
            Return Format(dblAddendumModWorm, "0.0000")
        End Get
        Set(ByVal Value As String)
            SetCoefficient(Value, dblAddendumModWorm)
        End Set
    End Property

    <Category("d Tooth"), Description("Backlash Gear is how much the wheel's teeth are thinned at the pitch circle.")> _
    Public Property Backlash_Gear() As String
        Get
            Return Format(dblBacklashGear, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblBacklashGear, True)
        End Set
    End Property

    <Category("d Tooth"), Description("Backlash Worm is how much the worm's thread is thinned at the pitch line.")> _
    Public Property Backlash_Worm() As String
        Get
            Return Format(dblBacklashWorm, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblBacklashWorm, True)
        End Set
    End Property

    <Category("d Tooth"), Description("Crowning Drop is the lead crowning of the wheel's teeth, as specified.")> _
    Public Property Crowning_Drop() As String
        Get
            Return Format(dblCrowningDrop, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblCrowningDrop, True)
        End Set
    End Property

    <Category("d Tooth"), Description("Advanced Cut Clearance is how much thicker the hob cutter's thread is than the worm's, so the wheel cut by Create Advanced Worm Gear clears the worm.")> _
    Public Property Advanced_Cut_Clearance() As String
        Get
            Return Format(dblAdvancedTweek, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblAdvancedTweek, True)
        End Set
    End Property

    <Category("e Material"), Description("Material is the material of the wheel.")> _
    Public Property Material() As String = ""

    <Category("e Material"), Description("Compressive Yield Strength PSI of the material.")> _
    Public Property Compressive_Yield_Strength_PSI() As Double

    <Category("e Material"), Description("Modulus of Elasticity KSI of the material.")> _
    Public Property Modulus_of_Elasticity_KSI() As Double

    <Category("e Material"), Description("Poissons Ratio of the material.")> _
    Public Property Poissons_Ratio() As Double

    <Category("e Material"), Description("Safe Bending Strength PSI of the material.")> _
    Public Property Safe_Bending_Strength_PSI() As Double

    <Category("e Material"), Description("Shrinkage Rate of the material (molded wheels).")> _
    Public Property Shrinkage_Rate() As Double

    <Category("e Material"), Description("Tensile Strength Ultimate PSI of the material.")> _
    Public Property Tensile_Strength_Ultimate_PSI() As Double

    <Category("f Calculated"), Description("Diametral Pitch Normal is the axial diametral pitch divided by the cosine of the lead angle.")> _
    Public ReadOnly Property Diametral_Pitch_Normal() As Double
        Get
            Return dblInch / dblAxialModule / Cos(dblLeadAngle * Default1.Degree)
        End Get
    End Property

    <Category("f Calculated"), Description("Module Normal is the axial module (mm) times the cosine of the lead angle.")> _
    Public ReadOnly Property Module_Normal() As Double
        Get
            Return dblAxialModule * If(inch = 1, Default1.m254, 1) * Cos(dblLeadAngle * Default1.Degree)
        End Get
    End Property

    <Category("f Calculated"), Description("Pressure Angle Normal: tan(normal) = tan(axial) x cos(lead angle), in degrees.")> _
    Public ReadOnly Property Pressure_Angle_Normal() As Double
        Get
            Return Atan(Tan(dblPressureAngle * Default1.Degree) * Cos(dblLeadAngle * Default1.Degree)) / Default1.Degree
        End Get
    End Property

    <Category("f Calculated"), Description("Diameter Pitch Gear is the wheel's pitch diameter: teeth times the axial module.")> _
    Public ReadOnly Property Diameter_Pitch_Gear() As Double
        Get
            Return dblPitchDiameter
        End Get
    End Property

    <Category("f Calculated"), Description("Center Distance is half the sum of the pitch diameters plus the two profile shifts.")> _
    Public ReadOnly Property Center_Distance() As Double
        Get
            Return dblCenterDistance
        End Get
    End Property

    <Category("f Calculated"), Description("Lead Worm is the axial advance of one thread per turn: threads times the axial pitch.")> _
    Public ReadOnly Property Lead_Worm() As Double
        Get
            Return dblWormLead
        End Get
    End Property

    <Category("f Calculated"), Description("Lead Worm Angle is the worm's lead angle at its pitch diameter, in degrees.")> _
    Public ReadOnly Property Lead_Worm_Angle() As Double
        Get
            Return dblLeadAngle
        End Get
    End Property

    <Category("f Calculated"), Description("Lead Gear is the lead of the wheel's tooth helix, whose helix angle is the worm's lead angle.")> _
    Public ReadOnly Property Lead_Gear() As Double
        Get
            Return dblGearLead
        End Get
    End Property

    <Category("f Calculated"), Description("Addendum Gear is (1 + wheel coefficient) axial modules.")> _
    Public ReadOnly Property Addendum_Gear() As Double
        Get
            Return (1 + dblAddendumModWheel) * dblAxialModule
        End Get
    End Property

    <Category("f Calculated"), Description("Dedendum Gear is (1.25 - wheel coefficient) axial modules.")> _
    Public ReadOnly Property Dedendum_Gear() As Double
        Get
            Return (1.25 - dblAddendumModWheel) * dblAxialModule
        End Get
    End Property

    <Category("f Calculated"), Description("Addendum Worm is (1 + worm coefficient) axial modules.")> _
    Public ReadOnly Property Addendum_Worm() As Double
        Get
            Return (1 + dblAddendumModWorm) * dblAxialModule
        End Get
    End Property

    <Category("f Calculated"), Description("Dedendum Worm is (1.25 - worm coefficient) axial modules.")> _
    Public ReadOnly Property Dedendum_Worm() As Double
        Get
            Return (1.25 - dblAddendumModWorm) * dblAxialModule
        End Get
    End Property

    <Category("f Calculated"), Description("Whole Depth is addendum plus dedendum: 2.25 axial modules.")> _
    Public ReadOnly Property Whole_Depth() As Double
        Get
            Return Addendum_Gear + Dedendum_Gear
        End Get
    End Property

    <Category("f Calculated"), Description("Fillet Radius is the largest root fillet the 0.25 module clearance takes: clearance / (1 - sin(pressure angle)).")> _
    Public ReadOnly Property Fillet_Radius() As Double
        Get
            Return dblClearance / (1 - Sin(dblPressureAngle * Default1.Degree))
        End Get
    End Property

    <Category("f Calculated"), Description("Worm Outside Diameter is the worm's pitch diameter plus two worm addenda (at the throat for a double-enveloping worm).")> _
    Public ReadOnly Property Worm_Outside_Diameter() As Double
        Get
            Return dblWormOD
        End Get
    End Property

    <Category("f Calculated"), Description("Gear Outside Diameter is the wheel's throat diameter: pitch diameter plus two wheel addenda.")> _
    Public ReadOnly Property Gear_Outside_Diameter() As Double
        Get
            Return dblPitchDiameter + 2 * Addendum_Gear
        End Get
    End Property

    <Category("f Calculated"), Description("Contact Ratio is the mid-plane contact ratio of the wheel with the worm's rack section (textbook rack and gear formula).")> _
    Public ReadOnly Property Contact_Ratio() As Double
        Get
            Dim a As Double = dblPressureAngle * Default1.Degree
            Dim R As Double = dblPitchDiameter / 2
            Dim Ra As Double = R + Addendum_Gear
            Dim Rb As Double = dblBaseDiameter / 2
            ' The worm's tip line lies (1 - wheel coefficient) modules inside the wheel's pitch circle.
            Dim dblRackAddendum As Double = (1 - dblAddendumModWheel) * dblAxialModule
            Return (Sqrt(Ra * Ra - Rb * Rb) - R * Sin(a) + dblRackAddendum / Sin(a)) / (PI * dblAxialModule * Cos(a))
        End Get
    End Property

    <Category("f Calculated"), Description("Tooth Thickness Gear is the wheel's tooth thickness at the pitch circle in the mid plane.")> _
    Public ReadOnly Property Tooth_Thickness_Gear() As Double
        Get
            Return PI * dblAxialModule / 2 + 2 * dblAddendumModWheel * dblAxialModule * Tan(dblPressureAngle * Default1.Degree) - dblBacklashGear
        End Get
    End Property

    <Category("f Calculated"), Description("Tooth Thickness Worm is the worm's axial thread thickness at the pitch line.")> _
    Public ReadOnly Property Tooth_Thickness_Worm() As Double
        Get
            Return PI * dblAxialModule / 2 + 2 * dblAddendumModWorm * dblAxialModule * Tan(dblPressureAngle * Default1.Degree) - dblBacklashWorm
        End Get
    End Property

    <Category("z Hub Data"), Description("Hub and Bore of the wheel.")> _
    Public ReadOnly Property Hub_and_Bore() As HubBore
        Get
            Return m_Hub_and_Bore
        End Get
    End Property

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property intNumberOfTeeth() As Integer = 40
    <Browsable(False)> Public Property intThreads() As Integer = 1
    ''' <summary>
    ''' The axial module in the set's length units: 1 / diametral pitch in inches, the module in mm.
    ''' </summary>
    <Browsable(False)> Public Property dblAxialModule() As Double = 0.125
    ''' <summary>
    ''' The axial pressure angle in degrees.
    ''' </summary>
    <Browsable(False)> Public Property dblPressureAngle() As Double = 20
    <Browsable(False)> Public Property dblWormPitchDiameter() As Double = 1.25
    <Browsable(False)> Public Property dblFaceWidth() As Double = 0.75
    <Browsable(False)> Public Property dblWormLength() As Double = 2
    <Browsable(False)> Public Property dblAddendumModWheel() As Double
    <Browsable(False)> Public Property dblAddendumModWorm() As Double
    <Browsable(False)> Public Property dblBacklashGear() As Double
    <Browsable(False)> Public Property dblBacklashWorm() As Double
    <Browsable(False)> Public Property dblCrowningDrop() As Double
    ''' <summary>
    ''' The hob cutter's extra thread thickness for the advanced cavity cut, in the set's units.
    ''' </summary>
    <Browsable(False)> Public Property dblAdvancedTweek() As Double = 0.002

    ''' <summary>
    ''' The wheel's hub, which a units switch rescales with the set.
    ''' </summary>
    Protected Overrides ReadOnly Property objHub() As HubBore
        Get
            Return m_Hub_and_Bore
        End Get
    End Property

    ''' <summary>
    ''' The wheel's pitch diameter: teeth times the axial module.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblPitchDiameter() As Double
        Get
            Return intNumberOfTeeth * dblAxialModule
        End Get
    End Property

    ''' <summary>
    ''' The wheel's base diameter in its mid plane.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblBaseDiameter() As Double
        Get
            Return dblPitchDiameter * Cos(dblPressureAngle * Default1.Degree)
        End Get
    End Property

    ''' <summary>
    ''' Threads times the axial pitch.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblWormLead() As Double
        Get
            Return intThreads * PI * dblAxialModule
        End Get
    End Property

    ''' <summary>
    ''' The worm's lead angle at its pitch diameter, in degrees.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblLeadAngle() As Double
        Get
            Return Atan(dblWormLead / (PI * dblWormPitchDiameter)) / Default1.Degree
        End Get
    End Property

    ''' <summary>
    ''' The lead of the wheel's tooth helix: PI x wheel pitch diameter / tan(lead angle).
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblGearLead() As Double
        Get
            Return PI * dblPitchDiameter / Tan(dblLeadAngle * Default1.Degree)
        End Get
    End Property

    ''' <summary>
    ''' Half the sum of the pitch diameters plus both profile shifts.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblCenterDistance() As Double
        Get
            Return (dblPitchDiameter + dblWormPitchDiameter) / 2 + (dblAddendumModWheel + dblAddendumModWorm) * dblAxialModule
        End Get
    End Property

    ''' <summary>
    ''' The worm's outside diameter (at the throat for a double-enveloping worm).
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblWormOD() As Double
        Get
            Return dblWormPitchDiameter + 2 * Addendum_Worm
        End Get
    End Property

    ''' <summary>
    ''' The tip clearance, 0.25 axial modules.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblClearance() As Double
        Get
            Return 0.25 * dblAxialModule
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the set's stored lengths by f when its units switch.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        dblAxialModule *= f
        dblWormPitchDiameter *= f
        dblFaceWidth *= f
        dblWormLength *= f
        dblBacklashGear *= f
        dblBacklashWorm *= f
        dblCrowningDrop *= f
        dblAdvancedTweek *= f
    End Sub

#Region "Parts"

    ''' <summary>
    ''' The wheel, as every component's PartCAD gives its part (a joined wheel, for instance).
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Return PartCADGear(myAP)
    End Function

    ''' <summary>
    ''' The wheel: a blank of the throat diameter revolved about the sketch Y axis, the teeth cut
    ''' the way Wheel_Cut_Method says (none for Cavity), the tooth pattern, the hub and bore, the
    ''' pitch circle and the parts joined to myAP.
    ''' </summary>
    Public Function PartCADGear(ByVal myAP As AssyPosition) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth
        Dim R As Double = dblPitchDiameter / 2
        Dim dblRoot As Double = R - Dedendum_Gear
        Dim dblTip As Double = Gear_Outside_Diameter / 2
        ' The wheel's tooth space at its pitch circle in the mid plane.
        Dim dblSpace As Double = PI * dblAxialModule - Tooth_Thickness_Gear
        objPart.PartName = strName
        RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, 0, dblTip), F, F)
        objPart.WormWheelCutMethod = Wheel_Cut_Method
        Select Case Wheel_Cut_Method
            Case PartFeaturesALL.WormWheelCutType.Loft
                ' Sections on planes through the worm axis, turned across the face. In each plane
                ' sketch X runs along the worm axis and the worm axis lies at sketch Y = center
                ' distance, so the section is the worm thread's axial section (root to beyond
                ' the throat), moved along the worm axis by the lead for the plane's turn.
                Dim dblInner As Double = dblWormPitchDiameter / 2 - Dedendum_Worm
                Dim dblMax As Double = Min(75 * Default1.Degree, Asin(Min(1, F / (2 * dblInner))))
                Dim intSections As Integer = (GearGeometry.InvolutePoints() \ 5) * 2 + 1
                Dim dblHand As Double = If(Direction_Gear = Direction.Right_Hand, 1, -1)
                With objPart.SketchLoftTooth
                    .Name = "ToothLoft"
                    .IsCut = True
                    .dblWormAxisDist = dblCenterDistance
                    For i As Integer = 0 To intSections - 1
                        Dim dblTurn As Double = -dblMax + 2 * dblMax * i / (intSections - 1)
                        Dim objSketch As New SketchCI
                        objSketch.SketchName = "ToothSection" & i.ToString
                        objSketch.Plane = PartFeaturesALL.PlanesCI.WormGearToothByWormAxis
                        objSketch.dblPlaneAngle = dblTurn / Default1.Degree
                        objSketch.Entities = SpaceOutline(dblRoot, dblTip + dblClearance, R, dblSpace, dblHand * dblWormLead * dblTurn / Default1.PI2, False)
                        .AddSection(objSketch, 0, True)
                    Next
                End With
            Case PartFeaturesALL.WormWheelCutType.Helix
                ' The involute tooth space of the mid plane, on a plane at one face, swept across
                ' the face along the wheel's helix.
                With objPart.WormGearHelix
                    .HelixName = "WormGearHelix"
                    .CutName = "WormGearTooth"
                    .ToothPlaneName = "WormGearToothPlane"
                    .SketchName = "WormGearTooth"
                    .SketchCI = GearGeometry.ToothSpaceSketch("WormGearTooth", R, dblBaseDiameter / 2, dblSpace / 2 / R, dblRoot, dblTip + dblClearance, False)
                    .StartPlane = PartFeaturesALL.PlanesCI.Top
                    .HelixPlane = PartFeaturesALL.PlanesCI.Top
                    .dblYc = F / 2
                    .dblPlaneOffset = F / 2
                    .dblHelixDiameter = dblPitchDiameter
                    .dblWormLead = dblGearLead
                    .Clockwise = (Direction_Gear = Direction.Right_Hand)
                End With
        End Select
        CircularPattern(objPart.Pattern, "ToothPattern", intNumberOfTeeth, R)
        m_Hub_and_Bore.AddToPart(objPart, F)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(dblPitchDiameter)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

    ''' <summary>
    ''' The worm, its axis the sketch Y axis of the Front plane. Cylindrical: a blank of the worm's
    ''' outside diameter and a thread space swept along the lead (WormHelix). Double enveloping:
    ''' an hourglass blank concentric with the wheel and the thread space swept along four guide
    ''' curves that follow the mesh (GuideCurveSet). A multi-start worm patterns its thread.
    ''' </summary>
    Public Function PartCADworm() As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim L As Double = dblWormLength
        objPart.PartName = strName & "_Worm"
        If Worm_Type = WormType.Cylindrical Then
            RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -L / 2, L / 2, 0, dblWormOD / 2), L, L)
            AddThreadHelix(objPart, dblWormOD / 2 + dblClearance, PI * dblAxialModule - Tooth_Thickness_Worm)
        Else
            AddDoubleEnvelopingWorm(objPart)
        End If
        AddThreadPattern(objPart)
        Return objPart
    End Function

    ''' <summary>
    ''' The hob cutter of the advanced cavity method ("Cutter"): the worm made to cut the wheel,
    ''' its tip reaching the wheel's root (one clearance beyond the worm's outside diameter) and
    ''' its thread dblAdvancedTweek thicker than the worm's.
    ''' </summary>
    Public Function PartCADhobb() As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim L As Double = dblWormLength
        Dim dblTip As Double = dblWormOD / 2 + dblClearance
        objPart.PartName = "Cutter"
        RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -L / 2, L / 2, 0, dblTip), L, L)
        AddThreadHelix(objPart, dblTip + dblClearance, PI * dblAxialModule - Tooth_Thickness_Worm - dblAdvancedTweek)
        AddThreadPattern(objPart)
        Return objPart
    End Function

#End Region

#Region "Part pieces"

    ''' <summary>
    ''' The closed trapezoid of a thread space: dblSpace wide at radius dblPitch, its flanks at the
    ''' pressure angle (widening outward), from radius r1 to r2, centred at dblCentre along the
    ''' other direction. blnRadialX puts the radius on sketch X, otherwise on sketch Y.
    ''' </summary>
    Private Function SpaceOutline(ByVal r1 As Double, ByVal r2 As Double, ByVal dblPitch As Double, ByVal dblSpace As Double, ByVal dblCentre As Double, ByVal blnRadialX As Boolean) As Collection
        Dim t As Double = Tan(dblPressureAngle * Default1.Degree)
        Dim h1 As Double = dblSpace / 2 + (r1 - dblPitch) * t
        Dim h2 As Double = dblSpace / 2 + (r2 - dblPitch) * t
        If blnRadialX Then
            Return GearGeometry.Outline(New Double() {r1, dblCentre - h1, r2, dblCentre - h2, r2, dblCentre + h2, r1, dblCentre + h1})
        End If
        Return GearGeometry.Outline(New Double() {dblCentre - h1, r1, dblCentre + h1, r1, dblCentre + h2, r2, dblCentre - h2, r2})
    End Function

    ''' <summary>
    ''' The thread cut of a cylindrical worm or hob: the axial section of the thread space (root to
    ''' dblOuter, dblSpace wide at the pitch line) on the Front plane at one end, swept the worm's
    ''' length along the lead.
    ''' </summary>
    Private Sub AddThreadHelix(ByVal objPart As PartFeaturesALL, ByVal dblOuter As Double, ByVal dblSpace As Double)
        Dim r As Double = dblWormPitchDiameter / 2
        With objPart.WormHelix
            .HelixName = "WormHelix"
            .CutName = "WormThread"
            .SketchName = "ThreadSpace"
            .SketchCI.SketchName = "ThreadSpace"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Front
            .SketchCI.Entities = SpaceOutline(r - Dedendum_Worm, dblOuter, r, dblSpace, -dblWormLength / 2, True)
            .StartPlane = PartFeaturesALL.PlanesCI.Front
            .HelixPlane = PartFeaturesALL.PlanesCI.Front
            .dblPlaneOffset = dblWormLength / 2
            .dblHelixDiameter = dblWormPitchDiameter
            .dblWormLead = dblWormLead
            .intWormThreads = intThreads
            .Clockwise = (Direction_Gear = Direction.Right_Hand)
        End With
    End Sub

    ''' <summary>
    ''' The hourglass blank and guide curves of a double-enveloping worm. The wheel centre lies at
    ''' x = center distance in the worm's Front plane (sketch Y the worm axis), so the blank's
    ''' outside is an arc about it through the worm's throat. A double-enveloping worm wraps at
    ''' most 120 degrees of the wheel, which bounds its length.
    ''' </summary>
    Private Sub AddDoubleEnvelopingWorm(ByVal objPart As PartFeaturesALL)
        Dim C As Double = dblCenterDistance
        Dim dblRhoTip As Double = C - dblWormOD / 2
        Dim h As Double = Min(dblWormLength / 2, dblRhoTip * Sin(PI / 3))
        Dim x As Double = C - Sqrt(dblRhoTip * dblRhoTip - h * h)
        Dim objSketch As New SketchCI
        objSketch.SketchName = "Blank"
        objSketch.Entities = New Collection
        objSketch.Entities.Add(NewLine(0, -h, x, -h))
        Dim objArc As New ArcByCSECI
        objArc.Xc = C : objArc.Yc = 0
        objArc.Xs = x : objArc.Ys = -h
        objArc.Xe = x : objArc.Ye = h
        objArc.Direction = -1
        objSketch.Entities.Add(objArc)
        objSketch.Entities.Add(NewLine(x, h, 0, h))
        objSketch.Entities.Add(NewLine(0, h, 0, -h))
        RevolveBlank(objPart, objSketch, 2 * h, 2 * h)

        ' The corners of the thread space at the throat (the wheel tooth's section in the mid
        ' plane): root and beyond the outside, each side. Each corner is carried by the mesh: the
        ' wheel turns and the worm turns teeth / threads times as far, and the curve is the corner's
        ' path seen from the worm.
        Dim r As Double = dblWormPitchDiameter / 2
        Dim r1 As Double = r - Dedendum_Worm
        Dim r2 As Double = dblWormOD / 2 + dblClearance
        Dim t As Double = Tan(dblPressureAngle * Default1.Degree)
        Dim dblSpace As Double = PI * dblAxialModule - Tooth_Thickness_Worm
        Dim h1 As Double = dblSpace / 2 + (r1 - r) * t
        Dim h2 As Double = dblSpace / 2 + (r2 - r) * t
        Dim dblRhoOut As Double = C - r2
        Dim dblSpan As Double = Asin(Min(1, h / dblRhoOut)) + (h2 / dblRhoOut)
        Dim dblRatio As Double = intNumberOfTeeth / intThreads * If(Direction_Gear = Direction.Right_Hand, -1, 1)
        Dim intPoints As Integer = GearGeometry.InvolutePoints()
        intPoints = Max(intPoints, CInt(Ceiling(2 * dblSpan * Abs(dblRatio) / Default1.PI2 * intPoints))) + 1
        With objPart.GuideCurveSet
            .Name = "DoubleEnvelope"
            .GuideCurve1 = GuideCurve(r1, -h1, dblSpan, dblRatio, intPoints)
            .GuideCurve2 = GuideCurve(r1, h1, dblSpan, dblRatio, intPoints)
            .GuideCurve3 = GuideCurve(r2, -h2, dblSpan, dblRatio, intPoints)
            .GuideCurve4 = GuideCurve(r2, h2, dblSpan, dblRatio, intPoints)
        End With
    End Sub

    ''' <summary>
    ''' The path, in the worm's frame, of the mid-plane point dblX from the worm axis and dblZ
    ''' along it while the wheel turns from -dblSpan to dblSpan and the worm dblRatio times as
    ''' far. Each point is {x, y, z} with y along the worm axis (the Front sketch Y) and z out of
    ''' the Front plane.
    ''' </summary>
    Private Function GuideCurve(ByVal dblX As Double, ByVal dblZ As Double, ByVal dblSpan As Double, ByVal dblRatio As Double, ByVal intPoints As Integer) As Collection
        Dim colPoints As New Collection
        Dim C As Double = dblCenterDistance
        Dim dblRho As Double = Sqrt((C - dblX) ^ 2 + dblZ * dblZ)
        Dim dblStart As Double = Atan2(dblZ, C - dblX)
        For i As Integer = 0 To intPoints - 1
            Dim dblTurn As Double = -dblSpan + 2 * dblSpan * i / (intPoints - 1)
            Dim x As Double = C - dblRho * Cos(dblStart + dblTurn)
            Dim phi As Double = dblTurn * dblRatio
            colPoints.Add(New List(Of Double) From {x * Cos(phi), dblRho * Sin(dblStart + dblTurn), -x * Sin(phi)})
        Next
        Return colPoints
    End Function

    ''' <summary>
    ''' The circular pattern of the thread cut about the worm axis, one a start.
    ''' </summary>
    Private Sub AddThreadPattern(ByVal objPart As PartFeaturesALL)
        CircularPattern(objPart.Pattern, "ThreadPattern", intThreads, dblWormPitchDiameter / 2)
    End Sub

    Private Function NewLine(ByVal xs As Double, ByVal ys As Double, ByVal xe As Double, ByVal ye As Double) As LineCI
        Dim objLine As New LineCI
        objLine.Xs = xs : objLine.Ys = ys
        objLine.Xe = xe : objLine.Ye = ye
        Return objLine
    End Function

    ''' <summary>
    ''' Parses an addendum modification coefficient (-1 to 1) into dblValue.
    ''' </summary>
    Private Sub SetCoefficient(ByVal Value As String, ByRef dblValue As Double)
        Dim dbl As Double
        If ParseNumber(Value, dbl) And dbl >= -1 And dbl <= 1 Then dblValue = dbl
    End Sub

#End Region

End Class
