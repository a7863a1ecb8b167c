Imports System.ComponentModel

''' <summary>
''' One straight or spiral bevel gear of a pair. The inputs are edited in the property grid; the
''' cone and tooth values follow from them by the Gleason textbook formulas, and PartCAD describes
''' the part: the cone blank revolved about its axis, the tooth space lofted through sections on
''' planes square to the axis (straight) or turned along the face by the spiral (spiral), and the
''' circular pattern of the teeth. Lengths are in the component's units; the pitch is kept as a
''' module in millimetres.
''' </summary>
Public Class Bevel
    Inherits GearComponent

    ''' <summary>
    ''' The tooth form: straight teeth (loft) or curved teeth at the spiral angle (sweep).
    ''' </summary>
    Public Enum BevelType
        Straight
        Spiral
    End Enum

    ''' <summary>
    ''' How the teeth are cut: generated straight teeth, Coniflex (crowned) straight teeth, or
    ''' face-milled or face-hobbed spiral teeth.
    ''' </summary>
    Public Enum ManufacturingMethod
        Generated
        Coniflex
        Face_Milled
        Face_Hobbed
    End Enum

    ''' <summary>
    ''' The lengthwise crowning of the tooth.
    ''' </summary>
    Public Enum LeadCrowningType
        None
        Circular
        Parabolic
    End Enum

#Region " Properties - Browsable"

    <Category("a General"), Description("Bevel Type is Straight (teeth lofted along the cone) or Spiral (teeth curved at the spiral angle).")> _
    Public Property Bevel_Type() As BevelType = BevelType.Straight

    <Category("a General"), Description("Manufacturing Method is how the teeth are cut.")> _
    Public Property Manufacturing_Method() As ManufacturingMethod = ManufacturingMethod.Generated

    <Category("a General"), Description("Spiral Hand is the hand of a spiral bevel's teeth; the mating gear takes the other hand.")> _
    Public Property Spiral_Hand() As HelixDirection = HelixDirection.Right_Hand

    <Category("b Inputs"), Description("Number of Teeth of this gear (3 or more).")> _
    Public Property Number_of_Teeth() As String
        Get
            Return intNumberOfTeeth.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberOfTeeth, 3)
        End Set
    End Property

    <Category("b Inputs"), Description("Mating Teeth is the number of teeth of the mating bevel gear; with the shaft angle it sets the pitch angle.")> _
    Public Property Mating_Teeth() As String
        Get
            Return intMatingTeeth.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intMatingTeeth, 3)
        End Set
    End Property

    <Category("b Inputs"), Description("Diametral Pitch is the number of teeth per inch of pitch diameter at the outer end (25.4 / module).")> _
    Public Property Diametral_Pitch() As String
        Get
            Return Format(Default1.m254 / dblModule, strDecimals)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblModule = Default1.m254 / dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Module is the pitch diameter at the outer end in millimetres per tooth.")> _
    Public Property Modular() As String
        Get
            Return Format(dblModule, strDecimals)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblModule = dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Pressure Angle of the teeth (normal pressure angle for spiral teeth), between 10 and 35 degrees.")> _
    Public Property Pressure_Angle() As String
        Get
            Return Format(dblPressureAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseAngle(Value, dbl) And dbl >= 10 And dbl <= 35 Then dblPressureAngle = dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Spiral Angle is the mean spiral angle of spiral teeth (0 to 60 degrees); straight teeth do not use it.")> _
    Public Property Spiral_Angle() As String
        Get
            Return Format(dblSpiralAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseAngle(Value, dbl) And dbl >= 0 And dbl <= 60 Then dblSpiralAngle = dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Shaft Angle is the angle between the axes of the pair, the sum of the two pitch angles (usually 90 degrees).")> _
    Public Property Angles_Sum_of_Pitch() As String
        Get
            Return Format(dblShaftAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseAngle(Value, dbl) And dbl > 0 And dbl < 180 Then dblShaftAngle = dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Face Width is the length of the teeth along the cone, less than the outer cone distance.")> _
    Public Property Face_Width() As String
        Get
            Return Format(dblFaceWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseLength(Value, dbl) And dbl > 0 And dbl < Outer_Cone_Distance Then dblFaceWidth = dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Addendum Modification Coefficient (-1 to 1) times the module is added to the Gleason addendum of this gear; give the mating gear the opposite value.")> _
    Public Property Coefficient_Addendum_Modification() As String
        Get
            Return Format(dblAddendumModCoef, "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl >= -1 And dbl <= 1 Then dblAddendumModCoef = dbl
        End Set
    End Property

    <Category("b Inputs"), Description("Backlash is the backlash of the pair at the outer end; this gear's tooth is thinned by half of it.")> _
    Public Property Backlash() As String
        Get
            Return Format(dblBacklash, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblBacklash, True)
        End Set
    End Property

    <Category("b Inputs"), Description("K Factor is the circular thickness factor read from the Gleason chart for the ratio; it moves thickness from the gear to the pinion.")> _
    Public Property K_Factor() As Double

    <Category("c Tooth"), Description("Pitch Diameter at the outer end: teeth times module.")> _
    Public ReadOnly Property Diameter_Pitch() As Double
        Get
            Return intNumberOfTeeth * dblModuleLength
        End Get
    End Property

    <Category("c Tooth"), Description("Circular Pitch at the outer end: pi times the module.")> _
    Public ReadOnly Property Circular_Pitch() As Double
        Get
            Return Math.PI * dblModuleLength
        End Get
    End Property

    <Category("c Tooth"), Description("Addendum at the outer end: the Gleason addendum for this member of the pair plus the addendum modification.")> _
    Public ReadOnly Property Addendum() As Double
        Get
            Dim dblRatio As Double = Math.Max(intNumberOfTeeth, intMatingTeeth) / Math.Min(intNumberOfTeeth, intMatingTeeth)
            Dim dblGear As Double
            If Bevel_Type = BevelType.Spiral Then
                dblGear = (0.46 + 0.39 / dblRatio ^ 2) * dblModuleLength
            Else
                dblGear = (0.54 + 0.46 / dblRatio ^ 2) * dblModuleLength
            End If
            ' The pinion (fewer teeth) takes the rest of the working depth.
            If intNumberOfTeeth < intMatingTeeth Then dblGear = dblWorkingDepth - dblGear
            Return dblGear + Addendum_Modification
        End Get
    End Property

    <Category("c Tooth"), Description("Dedendum at the outer end: whole depth less addendum.")> _
    Public ReadOnly Property Dedendum() As Double
        Get
            Return Whole_Depth - Addendum
        End Get
    End Property

    <Category("c Tooth"), Description("Whole Depth at the outer end: 2.188/P + 0.002 in for straight teeth, 1.888/P for spiral teeth.")> _
    Public ReadOnly Property Whole_Depth() As Double
        Get
            If Bevel_Type = BevelType.Spiral Then Return 1.888 * dblModuleLength
            Return 2.188 * dblModuleLength + 0.002 * dblInch
        End Get
    End Property

    <Category("c Tooth"), Description("Addendum Modification: the coefficient times the module.")> _
    Public ReadOnly Property Addendum_Modification() As Double
        Get
            Return dblAddendumModCoef * dblModuleLength
        End Get
    End Property

    <Category("c Tooth"), Description("Tooth Thickness: circular thickness at the outer pitch circle, less half the backlash.")> _
    Public ReadOnly Property Tooth_Thickness() As Double
        Get
            Dim p As Double = Circular_Pitch
            Dim dblMate As Double = dblWorkingDepth - Addendum
            Return p / 2 + (Addendum - dblMate) * Math.Tan(dblPressureAngle * Default1.Degree) / Math.Cos(dblSpiral) _
                + Math.Sign(intMatingTeeth - intNumberOfTeeth) * K_Factor * p - dblBacklash / 2
        End Get
    End Property

    <Category("c Tooth"), Description("Fillet Radius: the largest cutter edge radius the root clearance allows, clearance / (1 - sin pressure angle).")> _
    Public ReadOnly Property Fillet_Radius() As Double
        Get
            Return (Whole_Depth - dblWorkingDepth) / (1 - Math.Sin(dblPressureAngle * Default1.Degree))
        End Get
    End Property

    <Category("d Cone"), Description("Pitch Angle: atan(sin shaft angle / (mating teeth / teeth + cos shaft angle)).")> _
    Public ReadOnly Property Angle_Pitch() As Double
        Get
            Return dblPitchAngle / Default1.Degree
        End Get
    End Property

    <Category("d Cone"), Description("Face Angle: pitch angle plus the mating gear's dedendum angle (parallel clearance).")> _
    Public ReadOnly Property Angle_Face() As Double
        Get
            Dim dblMateDedendum As Double = Whole_Depth - (dblWorkingDepth - Addendum)
            Return Angle_Pitch + Math.Atan(dblMateDedendum / Outer_Cone_Distance) / Default1.Degree
        End Get
    End Property

    <Category("d Cone"), Description("Root Angle: pitch angle less the dedendum angle.")> _
    Public ReadOnly Property Angle_Root() As Double
        Get
            Return Angle_Pitch - Math.Atan(Dedendum / Outer_Cone_Distance) / Default1.Degree
        End Get
    End Property

    <Category("d Cone"), Description("Outer Cone Distance: pitch diameter / (2 sin pitch angle).")> _
    Public ReadOnly Property Outer_Cone_Distance() As Double
        Get
            Return Diameter_Pitch / (2 * Math.Sin(dblPitchAngle))
        End Get
    End Property

    <Category("d Cone"), Description("Pitch Apex to Crown along the axis: outer cone distance cos pitch angle less addendum sin pitch angle.")> _
    Public ReadOnly Property Crown_To_Apex() As Double
        Get
            Return Outer_Cone_Distance * Math.Cos(dblPitchAngle) - Addendum * Math.Sin(dblPitchAngle)
        End Get
    End Property

    <Category("d Cone"), Description("Crown to Back along the axis: the back cone runs one whole depth below the root before the back face.")> _
    Public ReadOnly Property Crown_To_Back() As Double
        Get
            Return Mounting_Distance - Crown_To_Apex
        End Get
    End Property

    <Category("d Cone"), Description("Mounting Distance: pitch apex to the back face along the axis.")> _
    Public ReadOnly Property Mounting_Distance() As Double
        Get
            Return Outer_Cone_Distance * Math.Cos(dblPitchAngle) + (Dedendum + Whole_Depth) * Math.Sin(dblPitchAngle)
        End Get
    End Property

    <Category("d Cone"), Description("Web Thickness: the blank's length along the axis from the back face to the front face.")> _
    Public ReadOnly Property Web_Thickness() As Double
        Get
            Return Mounting_Distance * dblFaceWidth / Outer_Cone_Distance
        End Get
    End Property

    <Category("e Lead Crowning"), Description("Lead Crowning Type is the lengthwise crowning of the tooth.")> _
    Public Property Lead_Crowning_Type() As LeadCrowningType = LeadCrowningType.None

    <Category("e Lead Crowning"), Description("Lead Crowning Drop is how much the tooth ends are relieved.")> _
    Public Property Lead_Crowning_Drop() As String
        Get
            Return Format(dblLeadCrowningDrop, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblLeadCrowningDrop, True)
        End Set
    End Property

    <Category("e Lead Crowning"), Description("Lead Crowning Radius: face width squared / (8 x drop); 0 without crowning.")> _
    Public ReadOnly Property Lead_Crowning_Radius() As Double
        Get
            If Lead_Crowning_Type = LeadCrowningType.None Or dblLeadCrowningDrop <= 0 Then Return 0
            Return dblFaceWidth ^ 2 / (8 * dblLeadCrowningDrop)
        End Get
    End Property

    <Category("f Quality and Material"), Description("AGMA Class is the AGMA quality number of the gear.")> _
    Public Property AGMA_Class() As Integer
    <Category("f Quality and Material"), Description("Material of the gear.")> _
    Public Property Material() As String = ""
    <Category("f Quality and Material"), Description("Compressive Yield Strength of the material in psi.")> _
    Public Property Compressive_Yield_Strength_PSI() As Double
    <Category("f Quality and Material"), Description("Modulus of Elasticity of the material in ksi.")> _
    Public Property Modulus_of_Elasticity_KSI() As Double
    <Category("f Quality and Material"), Description("Poisson's Ratio of the material.")> _
    Public Property Poissons_Ratio() As Double
    <Category("f Quality and Material"), Description("Safe Bending Strength of the material in psi.")> _
    Public Property Safe_Bending_Strength_PSI() As Double
    <Category("f Quality and Material"), Description("Shrinkage Rate of a molded material.")> _
    Public Property Shrinkage_Rate() As Double
    <Category("f Quality and Material"), Description("Ultimate Tensile Strength of the material in psi.")> _
    Public Property Tensile_Strength_Ultimate_PSI() As Double

    <Category("z Hub Data"), Description("Hub and Bore of the gear.")> _
    Public Property Hub_and_Bore() As HubBore = NewHub()

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property intNumberOfTeeth() As Integer = 20
    <Browsable(False)> Public Property intMatingTeeth() As Integer = 40
    ''' <summary>The module at the outer end in millimetres, whatever the component's units.</summary>
    <Browsable(False)> Public Property dblModule() As Double = 2.54
    ''' <summary>Pressure angle in degrees.</summary>
    <Browsable(False)> Public Property dblPressureAngle() As Double = 20
    ''' <summary>Mean spiral angle in degrees.</summary>
    <Browsable(False)> Public Property dblSpiralAngle() As Double = 35
    ''' <summary>Shaft angle (sum of the pair's pitch angles) in degrees.</summary>
    <Browsable(False)> Public Property dblShaftAngle() As Double = 90
    <Browsable(False)> Public Property dblFaceWidth() As Double = 0.6
    <Browsable(False)> Public Property dblAddendumModCoef() As Double
    <Browsable(False)> Public Property dblBacklash() As Double
    <Browsable(False)> Public Property dblLeadCrowningDrop() As Double

    ''' <summary>Pitch angle in RADIANS (Angle_Pitch shows it in degrees).</summary>
    <Browsable(False)> Public ReadOnly Property dblPitchAngle() As Double
        Get
            Dim dblSigma As Double = dblShaftAngle * Default1.Degree
            Return Math.Atan2(Math.Sin(dblSigma), intMatingTeeth / intNumberOfTeeth + Math.Cos(dblSigma))
        End Get
    End Property

    ''' <summary>Pitch diameter at the outer end in the component's units.</summary>
    <Browsable(False)> Public ReadOnly Property dblPitchDiameter() As Double
        Get
            Return Diameter_Pitch
        End Get
    End Property

    ''' <summary>
    ''' Where the pitch apex lies on the part's axis, from the part origin (the blank's mid plane)
    ''' toward the teeth, in the component's units: sketch +Y of the Front-plane blank, which is
    ''' model -Z. The two gears of a pair meet with their apexes at one point.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblApexOffset() As Double
        Get
            Return Mounting_Distance - Web_Thickness / 2
        End Get
    End Property

    ''' <summary>The hub, which a units switch rescales with the gear.</summary>
    Protected Overrides ReadOnly Property objHub() As HubBore
        Get
            Return Hub_and_Bore
        End Get
    End Property

#End Region

    ''' <summary>Multiplies the stored lengths by f when the units switch.</summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        dblFaceWidth *= f
        dblBacklash *= f
        dblLeadCrowningDrop *= f
    End Sub

    ''' <summary>The module in the component's length units.</summary>
    Private ReadOnly Property dblModuleLength() As Double
        Get
            Return dblModule / If(inch = 1, Default1.m254, 1)
        End Get
    End Property

    ''' <summary>Working depth: 2.000/P for straight teeth, 1.700/P for spiral teeth.</summary>
    Private ReadOnly Property dblWorkingDepth() As Double
        Get
            Return If(Bevel_Type = BevelType.Spiral, 1.7, 2.0) * dblModuleLength
        End Get
    End Property

    ''' <summary>The spiral angle in radians that the geometry uses: 0 for straight teeth.</summary>
    Private ReadOnly Property dblSpiral() As Double
        Get
            Return If(Bevel_Type = BevelType.Spiral, dblSpiralAngle * Default1.Degree, 0)
        End Get
    End Property

    ''' <summary>
    ''' The part: the blank (back face, back cone, face cone, front cone, front face) revolved on
    ''' the Front plane about sketch Y with its mid plane at the origin and the pitch apex at
    ''' dblApexOffset; the tooth space cut from the back face to beyond the toe, as a loft of
    ''' involute sections (straight) or a sweep of trapezoid sections turned along the face by the
    ''' spiral (spiral), both scaled from the apex; the circular pattern, the hub, the pitch circle
    ''' and the joined parts. Section planes lie square to the axis, at their sketch-Y heights.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim dblGamma As Double = dblPitchAngle
        Dim dblCone As Double = Outer_Cone_Distance
        Dim dblAdd As Double = Addendum
        Dim dblDepth As Double = Whole_Depth
        Dim dblMount As Double = Mounting_Distance
        Dim dblWeb As Double = Web_Thickness
        Dim yApex As Double = dblApexOffset
        Dim gFace As Double = Angle_Face * Default1.Degree
        Dim dblMod As Double = dblModuleLength

        ' Blank points (x = radius, y = along the axis toward the apex): the back face edge on
        ' the back cone, the crown, the toe on the face cone, the front face edge.
        Dim xBack As Double = dblCone * Math.Sin(dblGamma) - (Dedendum + dblDepth) * Math.Cos(dblGamma)
        Dim xCrown As Double = dblCone * Math.Sin(dblGamma) + dblAdd * Math.Cos(dblGamma)
        Dim yCrown As Double = yApex - Crown_To_Apex
        Dim dblRun As Double = dblFaceWidth / Math.Cos(gFace - dblGamma)
        Dim xToe As Double = xCrown - dblRun * Math.Sin(gFace)
        Dim yToe As Double = yCrown + dblRun * Math.Cos(gFace)
        Dim dblToe As Double = (dblCone - dblFaceWidth) / dblCone
        Dim objBlank As New SketchCI
        objBlank.SketchName = "Blank"
        objBlank.Entities = GearGeometry.Outline(New Double() {0, -dblWeb / 2, xBack, -dblWeb / 2, xCrown, yCrown, xToe, yToe, dblToe * xBack, dblWeb / 2, 0, dblWeb / 2})
        RevolveBlank(objPart, objBlank, dblMount, dblWeb)

        ' The tooth space runs from a little behind the back face to a little beyond the toe.
        ' Every section is the same shape scaled by its height h from the apex: pitch, root and
        ' cut radii lie on cones through the apex (the cut's outer cone one module above the
        ' crown).
        Dim dblRoot As Double = Angle_Root * Default1.Degree
        Dim dblOuter As Double = dblGamma + Math.Atan((dblAdd + dblMod) / dblCone)
        Dim dblSpace As Double = Math.PI / intNumberOfTeeth - Tooth_Thickness / Diameter_Pitch
        ' In a plane square to the axis the depth is stretched by 1 / cos(pitch angle), so a flank
        ' there leans by atan(cos(pitch angle) tan(transverse pressure angle)).
        Dim dblPressure As Double = Math.Atan(Math.Cos(dblGamma) * Math.Tan(dblPressureAngle * Default1.Degree) / Math.Cos(dblSpiral))
        Dim hHeel As Double = dblMount + dblMod / 2
        Dim hToe As Double = yApex - yToe - dblMod / 2
        If Bevel_Type = BevelType.Straight Then
            objPart.SketchLoftTooth.Offsetplane = PartFeaturesALL.PlanesCI.Top
            For Each h As Double In New Double() {hHeel, hToe}
                Dim rp As Double = h * Math.Tan(dblGamma)
                Dim strSection As String = "ToothSection" & (objPart.SketchLoftTooth.intSketches + 1).ToString
                Dim objSection As SketchCI = GearGeometry.ToothSpaceSketch(strSection, rp, rp * Math.Cos(dblPressure), dblSpace, h * Math.Tan(dblRoot), h * Math.Tan(dblOuter), False)
                objPart.SketchLoftTooth.AddSection(objSection, yApex - h, yApex - h > 0)
            Next
            objPart.SketchLoftTooth.Name = "ToothLoft"
            objPart.SketchLoftTooth.IsCut = True
        Else
            ' Constant spiral angle (logarithmic spiral on the developed pitch cone): a section at
            ' cone distance s is turned about the axis by tan(spiral) ln(s / mean cone distance) /
            ' sin(pitch angle), the hand giving the sign.
            Dim dblHand As Double = If(Spiral_Hand = HelixDirection.Right_Hand, 1, -1)
            Dim dblMean As Double = dblCone - dblFaceWidth / 2
            Const intSections As Integer = 5
            For i As Integer = 0 To intSections - 1
                Dim h As Double = hHeel + (hToe - hHeel) * i / (intSections - 1)
                Dim rp As Double = h * Math.Tan(dblGamma)
                Dim rf As Double = h * Math.Tan(dblRoot)
                Dim ro As Double = h * Math.Tan(dblOuter)
                Dim wp As Double = rp * dblSpace
                Dim wf As Double = wp - (rp - rf) * Math.Tan(dblPressure)
                Dim wo As Double = wp + (ro - rp) * Math.Tan(dblPressure)
                Dim theta As Double = dblHand * Math.Tan(dblSpiral) * Math.Log(h / Math.Cos(dblGamma) / dblMean) / Math.Sin(dblGamma)
                Dim y As Double = yApex - h
                Dim objSection As New SketchCI
                objSection.SketchName = "SpiralSection" & (i + 1).ToString
                objSection.Plane = PartFeaturesALL.PlanesCI.RefPlaneNone
                objSection.Entities = GearGeometry.Outline(New Double() {-wf, rf, wf, rf, wo, ro, -wo, ro})
                ' Three points (x, axial y, z) of the plane square to the axis at y, its sketch X
                ' turned by theta: the axis point, then along sketch X, then along sketch Y.
                objSection.dblPlanePoints = New Double(,) {{0, y, 0}, {ro * Math.Cos(theta), y, ro * Math.Sin(theta)}, {-ro * Math.Sin(theta), y, ro * Math.Cos(theta)}}
                objPart.Sweep.AddSection(objSection)
            Next
            objPart.Sweep.Name = "SpiralTooth"
        End If

        CircularPattern(objPart.Pattern, "ToothPattern", intNumberOfTeeth, Diameter_Pitch / 2)

        objPart.PartName = strName
        Hub_and_Bore.AddToPart(objPart, dblWeb)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(Diameter_Pitch)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

End Class
