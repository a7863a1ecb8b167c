Imports System.ComponentModel

''' <summary>
''' What the external and the internal involute spline share: the inputs (teeth, the pitch pair
''' P/Ps, pressure angle, face width, standard and root), the pitch, base and form values that
''' follow from them after ANSI B92.1 (or ISO 4156 / JIS B 1603), the tolerance and inspection
''' values entered from the standard's tables, the hub, and the part both build alike.
''' </summary>
Public MustInherit Class Spline
    Inherits GearComponent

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

#Region " Properties - Browsable"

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
            SetCount(Value, intNumberOfTeeth, 6)
        End Set
    End Property

    <Category("b Teeth"), Description("Diametral Pitch P is teeth per inch of pitch diameter, the numerator of the fractional pitch P/Ps.")> _
    Public Property Pitch_Diametral() As String
        Get
            Return Format(dblDiametralPitch, strDecimals)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblDiametralPitch = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Stub Pitch Ps, the denominator of the fractional pitch P/Ps, sets the tooth depth (standard Ps = 2P).")> _
    Public Property Pitch_Diametral_Stub() As String
        Get
            Return Format(dblStubPitch, strDecimals)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblStubPitch = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Pressure Angle of the spline: 30, 37.5 or 45 degrees.")> _
    Public Property Pressure_Angle() As String
        Get
            Return Format(dblPressureAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseAngle(Value, dbl) And (dbl = 30 Or dbl = 37.5 Or dbl = 45) Then dblPressureAngle = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Face Width is the length of the splined teeth.")> _
    Public Property Face_Width() As String
        Get
            Return Format(dblFaceWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblFaceWidth, False)
        End Set
    End Property

    <Category("b Teeth"), Description("Module is the metric view of the pitch, 25.4/P in millimetres.")> _
    Public ReadOnly Property Modular() As Double
        Get
            Return Default1.m254 / dblDiametralPitch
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
            Return Math.Min(0.01 * dblInch, Math.Max(0.001 * dblInch, 0.001 * Diameter_Pitch))
        End Get
    End Property

    <Category("c Diameters"), Description("Major Diameter Tolerance from the standard's table.")> _
    Public Property Major_Diameter_Tolerance() As Double

    <Category("c Diameters"), Description("Minor Diameter Tolerance from the standard's table.")> _
    Public Property Minor_Diameter_Tolerance() As Double

    <Category("e Tolerances"), Description("Tolerance Class of ANSI B92.1.")> _
    Public Property Tolerance_Class() As ToleranceClass = ToleranceClass.Class_5

    <Category("e Tolerances"), Description("Tolerance Grade of ISO 4156 (4 to 7).")> _
    Public Property Tolerance_Grade() As Integer = 5

    <Category("e Tolerances"), Description("Deviation is the fundamental deviation of the fit class (es of an external spline, EI of an internal one: 0 for H), from the standard's table.")> _
    Public Property Deviation() As Double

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

    <Category("f Inspection"), Description("Pin Diameter used for the measurement over (external) or between (internal) pins.")> _
    Public Property Pin_Diameter() As Double

    <Category("f Inspection"), Description("Chordal Measurement over the teeth to gage over.")> _
    Public Property Chordal_Measurement() As Double

    <Category("f Inspection"), Description("Chordal Measurement Teeth to Gage Over is how many teeth (external) or spaces (internal) the chordal measurement spans.")> _
    Public Property Chordal_Measurement_Teeth_to_Gage_Over() As Integer

    <Category("f Inspection"), Description("Fillet Radius is the minimum root fillet radius.")> _
    Public Property Fillet_Radius() As Double

    <Category("z Hub Data"), Description("Hub and Bore of the splined part; an internal spline's hub needs a bore of about the minor diameter.")> _
    Public Property Hub_and_Bore() As New HubBore

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property intNumberOfTeeth() As Integer = 12
    <Browsable(False)> Public Property dblDiametralPitch() As Double = 16
    <Browsable(False)> Public Property dblStubPitch() As Double = 32
    <Browsable(False)> Public Property dblPressureAngle() As Double = 30
    <Browsable(False)> Public Property dblFaceWidth() As Double = 1

    ''' <summary>
    ''' The addendum of the external spline (1 at 30, 0.9 at 37.5 and 0.8 at 45 degrees, over
    ''' Ps): from the pitch line to the external major and the internal minor diameter.
    ''' </summary>
    Protected ReadOnly Property dblAddendum() As Double
        Get
            Dim dblFactor As Double = 1
            If dblPressureAngle > 41 Then
                dblFactor = 0.8
            ElseIf dblPressureAngle > 33 Then
                dblFactor = 0.9
            End If
            Return dblFactor / dblStubPitch * dblInch
        End Get
    End Property

    ''' <summary>
    ''' The dedendum of the external spline, from the pitch line to the external minor and the
    ''' internal major diameter: at 30 degrees 1.8 for a fillet root, 1.35 (ANSI) or 1.5 (ISO,
    ''' JIS) for a flat root; 1.4 at 37.5 and 1.2 at 45 degrees; over Ps.
    ''' </summary>
    Protected ReadOnly Property dblDedendum() As Double
        Get
            Dim dblFactor As Double = 1.5
            If dblPressureAngle > 41 Then
                dblFactor = 1.2
            ElseIf dblPressureAngle > 33 Then
                dblFactor = 1.4
            ElseIf Root_and_Fit = RootAndFit.Fillet_Root_Side_Fit Then
                dblFactor = 1.8
            ElseIf Standard = SplineStandard.ANSI_B92_1 Then
                dblFactor = 1.35
            End If
            Return dblFactor / dblStubPitch * dblInch
        End Get
    End Property

    ''' <summary>
    ''' The hub, which a units switch rescales with the spline.
    ''' </summary>
    Protected Overrides ReadOnly Property objHub() As HubBore
        Get
            Return Hub_and_Bore
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the shared stored lengths by f when the units switch.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        dblFaceWidth *= f : Major_Diameter_Tolerance *= f : Minor_Diameter_Tolerance *= f
        Deviation *= f : Tact *= f : Teff *= f : Fillet_Radius *= f
        Pin_Diameter *= f : Chordal_Measurement *= f
    End Sub

    ''' <summary>
    ''' The splined part: a round blank from dblBlankInner to dblBlankOuter (diameters), one
    ''' involute tooth space dblSpace wide at the pitch circle cut from dblMinor to dblMajor
    ''' (internal teeth when blnInternal), patterned round the teeth, the hub and the pitch circle.
    ''' </summary>
    Protected Function SplinePart(ByVal myAP As AssyPosition, ByVal dblBlankInner As Double, ByVal dblBlankOuter As Double, ByVal dblSpace As Double,
                                  ByVal dblMinor As Double, ByVal dblMajor As Double, ByVal blnInternal As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth
        objPart.PartName = strName
        RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, dblBlankInner / 2, dblBlankOuter / 2), F, F)
        ' The space half-angle at the pitch circle is half the space width over the pitch radius.
        objPart.SketchExtrudeTooth = ToothCut(GearGeometry.ToothSpaceSketch("ToothSpace", Diameter_Pitch / 2, Diameter_Base / 2, dblSpace / Diameter_Pitch,
                                                                           dblMinor / 2, dblMajor / 2, blnInternal), F, myAP)
        CircularPattern(objPart.Pattern, "ToothPattern", intNumberOfTeeth, Diameter_Pitch / 2)
        Hub_and_Bore.AddToPart(objPart, F)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(Diameter_Pitch)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

End Class
