Imports System.ComponentModel

''' <summary>
''' An external involute spline (a splined shaft) of fractional pitch P/Ps after ANSI B92.1, or
''' the module-based ISO 4156 / JIS B 1603 form of it. The pitch, base, major, minor and form
''' diameters follow from the teeth, the pitch pair, the pressure angle and the root; tolerance
''' and inspection values from the standard's tables are entered in the grid.
''' </summary>
Public Class SplineExternal

    ''' <summary>
    ''' The standard the spline is made to. ISO 4156 and JIS B 1603 cut a flat root deeper.
    ''' </summary>
    Public Enum SplineStandard
        ANSI_B92_1
        ISO_4156
        JIS_B_1603
    End Enum

    ''' <summary>
    ''' The root form and the fit: on the flanks (side fit) or on the major diameter.
    ''' </summary>
    Public Enum RootAndFit
        Flat_Root_Side_Fit
        Fillet_Root_Side_Fit
        Flat_Root_Major_Diameter_Fit
    End Enum

    ''' <summary>
    ''' The B92.1 tolerance classes.
    ''' </summary>
    Public Enum ToleranceClass
        Class_4 = 4
        Class_5 = 5
        Class_6 = 6
        Class_7 = 7
    End Enum

    ''' <summary>
    ''' The fit classes of an external spline (fundamental deviation es) against an H internal.
    ''' </summary>
    Public Enum FitClass
        d
        e
        f
        h
        js
        k
    End Enum

    Private m_Units As ciUnits = ciUnits.Inches

    ''' <summary>
    ''' Creates a 12 tooth 16/32 spline with a hub bore of the options' default bore size.
    ''' </summary>
    Public Sub New()
        Hub_and_Bore = New HubBore
        Hub_and_Bore.LengthUnits = LengthUnits
        Hub_and_Bore.dblBore = Default1.objOptions.dblDefaultBoreSize
        If Default1.objOptions.inch <> inch Then Hub_and_Bore.dblBore /= 25.4
    End Sub

#Region " Properties - Browsable"

    <Category("a General"), Description("Component Name is the name of the spline and of its part.")> _
    Public Property Component_Name() As String
        Get
            Return strName
        End Get
        Set(ByVal Value As String)
            strName = Value
        End Set
    End Property

    <Category("a General"), Description("Units are the length units of the spline. Switching them keeps its physical size.")> _
    Public Property Units() As ciUnits
        Get
            Return m_Units
        End Get
        Set(ByVal Value As ciUnits)
            If Value <> m_Units Then
                Dim f As Double = If(Value = ciUnits.Inches, 1 / 25.4, 25.4)
                dblFaceWidth *= f : Major_Diameter_Tolerance *= f : Minor_Diameter_Tolerance *= f
                Deviation *= f : As_ *= f : Tact *= f : Teff *= f : Fillet_Radius *= f
                Pin_Diameter *= f : Measurement_Over_Pins_Act_Max *= f : Measurement_Over_Pins_Act_Min *= f
                Measurement_Over_Pins_Eff_Max *= f : Chordal_Measurement *= f
                Hub_and_Bore.Scale(f)
                m_Units = Value
                Hub_and_Bore.LengthUnits = LengthUnits
                Default1.SwitchPartScale(Me)
            End If
        End Set
    End Property

    <Category("a General"), Description("Standard is the spline standard. ISO 4156 and JIS B 1603 have a flat root dedendum of 1.5/Ps, ANSI B92.1 one of 1.35/Ps.")> _
    Public Property Standard() As SplineStandard = SplineStandard.ANSI_B92_1

    <Category("a General"), Description("Root and Fit picks a flat or fillet root and whether the spline fits on its flanks or on its major diameter.")> _
    Public Property Root_and_Fit() As RootAndFit = RootAndFit.Flat_Root_Side_Fit

    <Category("b Teeth"), Description("Number of Teeth of the spline, at least 6.")> _
    Public Property Number_of_Teeth() As String
        Get
            Return intNumberOfTeeth.ToString
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 4, blnValue)
            If blnValue And dbl >= 6 And dbl = Int(dbl) Then intNumberOfTeeth = CInt(dbl)
        End Set
    End Property

    <Category("b Teeth"), Description("Diametral Pitch P is teeth per inch of pitch diameter, the numerator of the fractional pitch P/Ps.")> _
    Public Property Pitch_Diametral() As String
        Get
            Return Format(dblDiametralPitch, strDecimals)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 4, blnValue)
            If blnValue And dbl > 0 Then dblDiametralPitch = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Stub Pitch Ps, the denominator of the fractional pitch P/Ps, sets the tooth depth (standard Ps = 2P).")> _
    Public Property Pitch_Diametral_Stub() As String
        Get
            Return Format(dblStubPitch, strDecimals)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 4, blnValue)
            If blnValue And dbl > 0 Then dblStubPitch = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Pressure Angle of the spline: 30, 37.5 or 45 degrees.")> _
    Public Property Pressure_Angle() As String
        Get
            Return Format(dblPressureAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractDegreeValue(Value, dbl, 4, blnValue)
            If blnValue And (dbl = 30 Or dbl = 37.5 Or dbl = 45) Then dblPressureAngle = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Face Width is the length of the splined teeth.")> _
    Public Property Face_Width() As String
        Get
            Return Format(dblFaceWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractLinearValue(Value, dbl, 4, LengthUnits, blnValue)
            If blnValue And dbl > 0 Then dblFaceWidth = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Module is the metric view of the pitch, 25.4/P in millimetres.")> _
    Public ReadOnly Property Modular() As Double
        Get
            Return 25.4 / dblDiametralPitch
        End Get
    End Property

    <Category("b Teeth"), Description("Circular Pitch is PI/P, the arc from tooth to tooth on the pitch circle.")> _
    Public ReadOnly Property Pitch_Circular() As Double
        Get
            Return Math.PI / dblDiametralPitch * dblInch
        End Get
    End Property

    <Category("c Diameters"), Description("Pitch Diameter is N/P.")> _
    Public ReadOnly Property Diameter_Pitch() As Double
        Get
            Return intNumberOfTeeth / dblDiametralPitch * dblInch
        End Get
    End Property

    <Category("c Diameters"), Description("Base Diameter is the pitch diameter times the cosine of the pressure angle.")> _
    Public ReadOnly Property Diameter_Base() As Double
        Get
            Return Diameter_Pitch * Math.Cos(dblPressureAngle * Default1.Degree)
        End Get
    End Property

    <Category("c Diameters"), Description("Form Clearance is 0.001 times the pitch diameter, kept between 0.001in and 0.010in.")> _
    Public ReadOnly Property Form_Clearance() As Double
        Get
            Return FormClearance(Diameter_Pitch, dblInch)
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter True Involute Form is the mating internal minor diameter less twice the form clearance: (N-1)/P - 2cF at 30 degrees.")> _
    Public ReadOnly Property Diameter_True_Involute_Form() As Double
        Get
            Return Diameter_Pitch - 2 * dblAddendum - 2 * Form_Clearance
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Major Maximum is the pitch diameter plus two addenda: (N+1)/P at 30 degrees.")> _
    Public ReadOnly Property Diameter_Major_Maximum() As Double
        Get
            Return Diameter_Pitch + 2 * dblAddendum
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Major Minimum is the maximum less the major diameter tolerance.")> _
    Public ReadOnly Property Diameter_Major_Minimum() As Double
        Get
            Return Diameter_Major_Maximum - Major_Diameter_Tolerance
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Minor Maximum is the pitch diameter less two dedendums: (N-1.35)/P flat root, (N-1.8)/P fillet root at 30 degrees.")> _
    Public ReadOnly Property Diameter_Minor_Maximum() As Double
        Get
            Return Diameter_Pitch - 2 * dblDedendum
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Minor Minimum is the maximum less the minor diameter tolerance.")> _
    Public ReadOnly Property Diameter_Minor_Minimum() As Double
        Get
            Return Diameter_Minor_Maximum - Minor_Diameter_Tolerance
        End Get
    End Property

    <Category("c Diameters"), Description("Major Diameter Tolerance from the standard's table.")> _
    Public Property Major_Diameter_Tolerance() As Double

    <Category("c Diameters"), Description("Minor Diameter Tolerance from the standard's table.")> _
    Public Property Minor_Diameter_Tolerance() As Double

    <Category("d Tooth Thickness"), Description("Tooth Thickness Basic is PI/(2P), half the circular pitch.")> _
    Public ReadOnly Property Tooth_Thickness_Basic() As Double
        Get
            Return Pitch_Circular / 2
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Effective Maximum is the basic thickness less the deviation es.")> _
    Public ReadOnly Property Tooth_Thickness_Effective_Maximum() As Double
        Get
            Return Tooth_Thickness_Basic - Deviation
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Effective Minimum is the actual minimum plus the effective variation Teff.")> _
    Public ReadOnly Property Tooth_Thickness_Effective_Minimum() As Double
        Get
            Return Tooth_Thickness_Actual_Minimum + Teff
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Actual Maximum is the effective maximum less the effective variation Teff.")> _
    Public ReadOnly Property Tooth_Thickness_Actual_Maximum() As Double
        Get
            Return Tooth_Thickness_Effective_Maximum - Teff
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Actual Minimum is the effective maximum less the total tolerance TG.")> _
    Public ReadOnly Property Tooth_Thickness_Actual_Minimum() As Double
        Get
            Return Tooth_Thickness_Effective_Maximum - TG
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Clearance Effective Minimum against an H internal spline (EI = 0) is the deviation es.")> _
    Public ReadOnly Property Clearance_Effective_Minimum() As Double
        Get
            Return Deviation
        End Get
    End Property

    <Category("e Tolerances"), Description("Tolerance Class of ANSI B92.1.")> _
    Public Property Tolerance_Class() As ToleranceClass = ToleranceClass.Class_5

    <Category("e Tolerances"), Description("Spline Fit Class is the fundamental deviation letter of the external spline.")> _
    Public Property Spline_Fit_Class() As FitClass = FitClass.h

    <Category("e Tolerances"), Description("Tolerance Grade of ISO 4156 (4 to 7).")> _
    Public Property Tolerance_Grade() As Integer = 5

    <Category("e Tolerances"), Description("Deviation is the fundamental deviation es of the fit class, from the standard's table.")> _
    Public Property Deviation() As Double

    <Category("e Tolerances"), Description("As is the upper tooth thickness deviation after DIN 5480, from its table.")> _
    Public Property As_() As Double

    <Category("e Tolerances"), Description("Tact is the machining tolerance T, from the standard's table.")> _
    Public Property Tact() As Double

    <Category("e Tolerances"), Description("Teff is the effective variation, from the standard's table.")> _
    Public Property Teff() As Double

    <Category("e Tolerances"), Description("TG is the total tolerance Tact + Teff.")> _
    Public ReadOnly Property TG() As Double
        Get
            Return Tact + Teff
        End Get
    End Property

    <Category("e Tolerances"), Description("Tolerance Class JIS is the JIS B 1603 class name.")> _
    Public Property Tolerance_Class_JIS() As String = ""

    <Category("e Tolerances"), Description("Spline Fit Class JIS is the JIS B 1603 fit name.")> _
    Public Property Spline_Fit_Class_JIS() As String = ""

    <Category("f Inspection"), Description("Pin Diameter used for the measurement over pins.")> _
    Public Property Pin_Diameter() As Double

    <Category("f Inspection"), Description("Measurement Over Pins, actual maximum.")> _
    Public Property Measurement_Over_Pins_Act_Max() As Double

    <Category("f Inspection"), Description("Measurement Over Pins, actual minimum.")> _
    Public Property Measurement_Over_Pins_Act_Min() As Double

    <Category("f Inspection"), Description("Measurement Over Pins, effective maximum.")> _
    Public Property Measurement_Over_Pins_Eff_Max() As Double

    <Category("f Inspection"), Description("Chordal Measurement over the teeth to gage over.")> _
    Public Property Chordal_Measurement() As Double

    <Category("f Inspection"), Description("Chordal Measurement Teeth to Gage Over is how many teeth the chordal measurement spans.")> _
    Public Property Chordal_Measurement_Teeth_to_Gage_Over() As Integer

    <Category("f Inspection"), Description("Fillet Radius is the minimum root fillet radius.")> _
    Public Property Fillet_Radius() As Double

    <Category("z Hub Data"), Description("Hub and Bore of the splined shaft.")> _
    Public Property Hub_and_Bore() As HubBore

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property strName() As String = "SplineExternal"
    <Browsable(False)> Public Property strInternalID() As String = Guid.NewGuid.ToString
    <Browsable(False)> Public Property intNumberOfTeeth() As Integer = 12
    <Browsable(False)> Public Property dblDiametralPitch() As Double = 16
    <Browsable(False)> Public Property dblStubPitch() As Double = 32
    <Browsable(False)> Public Property dblPressureAngle() As Double = 30
    <Browsable(False)> Public Property dblFaceWidth() As Double = 1

    <Browsable(False)> Public ReadOnly Property inch() As Integer
        Get
            Return CInt(m_Units)
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property LengthUnits() As String
        Get
            If m_Units = ciUnits.Inches Then Return "in"
            Return "mm"
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property strDecimals() As String
        Get
            Return Default1.objOptions.strDecimals
        End Get
    End Property

    ''' <summary>
    ''' The root (minor) diameter the part is cut to, Diameter_Minor_Maximum.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblMinorDiameter() As Double
        Get
            Return Diameter_Minor_Maximum
        End Get
    End Property

    ''' <summary>
    ''' One inch in the spline's length units.
    ''' </summary>
    Private ReadOnly Property dblInch() As Double
        Get
            Return If(m_Units = ciUnits.Inches, 1, 25.4)
        End Get
    End Property

    ''' <summary>
    ''' The addendum, from the pitch line to the external major diameter.
    ''' </summary>
    Private ReadOnly Property dblAddendum() As Double
        Get
            Return AddendumFactor(dblPressureAngle) / dblStubPitch * dblInch
        End Get
    End Property

    ''' <summary>
    ''' The dedendum, from the pitch line to the external minor diameter.
    ''' </summary>
    Private ReadOnly Property dblDedendum() As Double
        Get
            Return DedendumFactor(Standard, Root_and_Fit, dblPressureAngle) / dblStubPitch * dblInch
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The addendum times Ps: 1 at 30, 0.9 at 37.5 and 0.8 at 45 degrees pressure angle.
    ''' </summary>
    Friend Shared Function AddendumFactor(ByVal dblPressureAngle As Double) As Double
        If dblPressureAngle > 41 Then Return 0.8
        If dblPressureAngle > 33 Then Return 0.9
        Return 1
    End Function

    ''' <summary>
    ''' The dedendum times Ps: at 30 degrees 1.8 for a fillet root, 1.35 (ANSI) or 1.5 (ISO, JIS)
    ''' for a flat root; 1.4 at 37.5 and 1.2 at 45 degrees.
    ''' </summary>
    Friend Shared Function DedendumFactor(ByVal eStandard As SplineStandard, ByVal eRoot As RootAndFit, ByVal dblPressureAngle As Double) As Double
        If dblPressureAngle > 41 Then Return 1.2
        If dblPressureAngle > 33 Then Return 1.4
        If eRoot = RootAndFit.Fillet_Root_Side_Fit Then Return 1.8
        If eStandard = SplineStandard.ANSI_B92_1 Then Return 1.35
        Return 1.5
    End Function

    ''' <summary>
    ''' The form clearance cF = 0.001 D, at least 0.001in and at most 0.010in, in the units whose
    ''' inch is dblInch.
    ''' </summary>
    Friend Shared Function FormClearance(ByVal dblPitchDiameter As Double, ByVal dblInch As Double) As Double
        Return Math.Min(0.01 * dblInch, Math.Max(0.001 * dblInch, 0.001 * dblPitchDiameter))
    End Function

    ''' <summary>
    ''' The pitch circle as a construction circle on the Top plane.
    ''' </summary>
    Friend Shared Function PitchCircleSketch(ByVal dblPitchDiameter As Double) As SketchCI
        Dim objSketch As New SketchCI
        Dim objCircle As New CircleCI
        objCircle.Diameter = dblPitchDiameter
        objCircle.Construction = True
        objSketch.SketchName = "PitchCircle"
        objSketch.Plane = PartFeaturesALL.PlanesCI.Top
        objSketch.Entities = New Collection
        objSketch.Entities.Add(objCircle)
        Return objSketch
    End Function

    ''' <summary>
    ''' The splined shaft: a round blank to the major diameter, one involute tooth space cut from
    ''' the minor to the major diameter at the maximum effective tooth thickness, patterned round
    ''' the teeth, and the hub and bore.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth
        objPart.PartName = strName
        With objPart.SketchRevolveBase
            .SketchCI = GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, 0, Diameter_Major_Maximum / 2)
            .Axis = GearGeometry.RevolveAxis(F)
            .Degrees = 360
            .Name = "Blank"
            .Depth = F
        End With
        objPart.SketchExtrudeTooth = New ExtrudeCI
        With objPart.SketchExtrudeTooth
            ' The space half-angle at the pitch circle is half the space width over the pitch radius.
            .SketchCI = GearGeometry.ToothSpaceSketch("ToothSpace", Diameter_Pitch / 2, Diameter_Base / 2, (Pitch_Circular - Tooth_Thickness_Effective_Maximum) / Diameter_Pitch,
                                                      Diameter_Minor_Maximum / 2, Diameter_Major_Maximum / 2, False)
            .IsCut = True
            .Depth1 = F / 2
            .Depth2 = F / 2
            .intSideSE = 1
            .Name = "Tooth"
            .Offset = GearGeometry.JoinedOffset(myAP, dblFaceWidth)
        End With
        With objPart.Pattern
            .Plane = PartFeaturesALL.PlanesCI.Top
            .PatternType = EntitiesCI.PatternType.Circular
            .TeethToPattern = CShort(intNumberOfTeeth)
            .RepeatIncrement = 2 * Math.PI / intNumberOfTeeth
            .dblPatternRadius = Diameter_Pitch / 2
            .Name = "ToothPattern"
        End With
        Hub_and_Bore.AddToPart(objPart, dblFaceWidth)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(Diameter_Pitch)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

End Class
